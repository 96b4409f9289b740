<%@ WebService Language="VB" CodeBehind="CPMSPvt3.asmx.vb" Class="torriZa.CPMSPvt3" %>
