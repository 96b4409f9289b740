<%@ WebService Language="VB" CodeBehind="ForgotPassword.asmx.vb" Class="torriZa.ForgotPassword" %>
