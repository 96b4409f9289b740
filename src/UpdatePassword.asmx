<%@ WebService Language="VB" CodeBehind="UpdatePassword.asmx.vb" Class="torriZa.UpdatePassword" %>
