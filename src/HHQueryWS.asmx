<%@ WebService Language="VB" CodeBehind="HHQueryWS.asmx.vb" Class="torriZa.HHQueryWS" %>
