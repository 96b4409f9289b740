<%@ WebService Language="VB" CodeBehind="VehicleAcceptedAtPound.vb" Class="torriZa.VehicleAcceptedAtPound" %>
