<%@ WebService Language="VB" CodeBehind="RevokePermit.asmx.vb" Class="torriZa.RevokePermit" %>
