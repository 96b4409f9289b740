<%@ WebService Language="VB" CodeBehind="VechileLocation.vb" Class="torriZa.VehicleMovedToAnotherLocation" %>
