<%@ WebService Language="VB" CodeBehind="ResubmitToLicensingAuthorityTMA2004.asmx.vb" Class="torriZa.ResubmitToLicensingAuthorityTMA2004" %>
