<%@ WebService Language="VB" CodeBehind="RenewPermit.asmx.vb" Class="torriZa.RenewPermit" %>
