<%@ WebService Language="VB" CodeBehind="AppealRefused.asmx.vb" Class="torriZa.AppealRefused" %>
