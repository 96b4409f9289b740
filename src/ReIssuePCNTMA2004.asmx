<%@ WebService Language="VB" CodeBehind="ReIssuePCNTMA2004.asmx.vb" Class="torriZa.ReIssuePCNTMA2004" %>
