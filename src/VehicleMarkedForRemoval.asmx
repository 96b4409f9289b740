<%@ WebService Language="VB" CodeBehind="VehicleMarkedForRemoval.asmx.vb" Class="torriZa.VehicleMarkedForRemoval" %>
