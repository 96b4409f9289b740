<%@ WebService Language="VB" CodeBehind="disposedOfVehicle.asmx.vb" Class="torriZa.DisposeOfVehicle" %>
