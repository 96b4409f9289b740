<%@ WebService Language="VB" CodeBehind="PVTIssued.asmx.vb" Class="torriZa.PVTIssued" %>
