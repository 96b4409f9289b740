<%@ WebService Language="VB" CodeBehind="CPMSPermits2.asmx.vb" Class="torriZa.CPMSPermits2" %>
