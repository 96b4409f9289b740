<%@ WebService Language="VB" CodeBehind="AppealContested.asmx.vb" Class="torriZa.AppealContested" %>
