<%@ WebService Language="VB" CodeBehind="ReIssuePCN.asmx.vb" Class="torriZa.ReIssuePCN" %>
