<%@ WebService Language="VB" CodeBehind="MarkStatutoryDecReceived.asmx.vb" Class="torriZa.MarkStatutoryDecReceived" %>
