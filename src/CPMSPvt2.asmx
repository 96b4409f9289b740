<%@ WebService Language="VB" CodeBehind="WS/CPMSPvt2.vb" Class="torriZa.WS.CPMSPvt2" %>
