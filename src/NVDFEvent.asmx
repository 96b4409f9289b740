<%@ WebService Language="VB" CodeBehind="NVDFEvent.asmx.vb" Class="torriZa.NVDFEvent" %>
