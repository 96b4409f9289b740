<%@ WebService Language="VB" CodeBehind="AddTextMessage.asmx.vb" Class="torriZa.AddTextMessage" %>
