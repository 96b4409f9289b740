<%@ WebService Language="VB" CodeBehind="AddPermitReceipt.vb" Class="torriZa.AddPermitReceipt" %>
