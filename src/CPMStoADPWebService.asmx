<%@ WebService Language="VB" CodeBehind="CPMStoADPWebService.vb" Class="torriZa.CPMStoADPWebService" %>
