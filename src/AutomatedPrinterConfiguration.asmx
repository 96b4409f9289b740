<%@ WebService Language="VB" CodeBehind="AutomatedPrinterConfiguration.asmx.vb" Class="torriZa.AutomatedPrinterConfiguration" %>
