<%@ WebService Language="VB" CodeBehind="CPMSPermits.vb" Class="torriZa.CPMSPermits" %>
