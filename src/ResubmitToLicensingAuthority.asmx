<%@ WebService Language="VB" CodeBehind="ResubmitToLicensingAuthority.asmx.vb" Class="torriZa.ResubmitToLicensingAuthority" %>
