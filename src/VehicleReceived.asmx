<%@ WebService Language="VB" CodeBehind="VehicleReceived.asmx.vb" Class="torriZa.VehicleReceived" %>
