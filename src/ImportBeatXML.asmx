<%@ WebService Language="VB" CodeBehind="ImportBeatXML.asmx.vb" Class="torriZa.ImportBeatXML" %>
