<%@ WebService Language="VB" CodeBehind="vehicleRemoveAndEnroute.asmx.vb" Class="torriZa.VehicleRemoved" %>
