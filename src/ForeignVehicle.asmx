<%@ WebService Language="VB" CodeBehind="ForeignVehicle.asmx.vb" Class="torriZa.ForeignVehicle" %>
