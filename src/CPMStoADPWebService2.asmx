<%@ WebService Language="VB" CodeBehind="CPMStoADPWebService2.asmx.vb" Class="torriZa.CPMStoADPWebService2" %>
