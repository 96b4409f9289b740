<%@ WebService Language="VB" CodeBehind="VehicleReleasedFromPound.vb" Class="torriZa.VehicleReleasedFromPound" %>
