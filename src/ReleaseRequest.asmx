<%@ WebService Language="VB" CodeBehind="payPCN.asmx.vb" Class="torriZa.ReleaseRequest" %>
