<%@ WebService Language="VB" CodeBehind="AddPaymentReceipt.asmx.vb" Class="torriZa.AddPaymentReceipt" %>
