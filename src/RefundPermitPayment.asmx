<%@ WebService Language="VB" CodeBehind="RefundPermitPayment.asmx.vb" Class="torriZa.RefundPermitPayment" %>
