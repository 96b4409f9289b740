<%@ WebService Language="VB" CodeBehind="RefundPayment.vb" Class="torriZa.RefundPayment" %>
