<%@ WebService Language="VB" CodeBehind="PrintJobMonitor.asmx.vb" Class="torriZa.PrintJobMonitor" %>
