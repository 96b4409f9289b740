<%@ WebService Language="VB" CodeBehind="GenerateEvent.vb" Class="torriZa.GenerateEvent" %>
