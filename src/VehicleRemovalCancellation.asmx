<%@ WebService Language="VB" CodeBehind="VehicleRemovalCancellation-Web-Service.asmx.vb" Class="torriZa.VehicleRemovalCancellation" %>
