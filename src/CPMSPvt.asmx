<%@ WebService Language="VB" CodeBehind="CPMSPvt.asmx.vb" Class="torriZa.CPMSPvt" %>
