<%@ WebService Language="VB" CodeBehind="WS/unpayPCN.vb" Class="torriZa.WS.UnpayPCN" %>
