<%@ WebService Language="VB" CodeBehind="MarkStateDeclarationNotOOTPCN.vb" Class="torriZa.MarkStatDecOOTAccepted" %>
