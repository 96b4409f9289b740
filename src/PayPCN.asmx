<%@ WebService Language="VB" CodeBehind="PayPCN.asmx.vb" Class="torriZa.PayPCN" %>
