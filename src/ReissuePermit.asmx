<%@ WebService Language="VB" CodeBehind="ReissuePermit.asmx.vb" Class="torriZa.ReissuePermit" %>
