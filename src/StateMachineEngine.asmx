<%@ WebService Language="VB" CodeBehind="StateMachineEngine-Web-Service.asmx.vb" Class="torriZa.StateMachineEngine" %>
