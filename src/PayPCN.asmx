<%@ WebService Language="VB" CodeBehind="PayPCN.2.asmx.vb" Class="torriZa.PayPCN" %>
