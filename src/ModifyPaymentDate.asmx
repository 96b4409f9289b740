<%@ WebService Language="VB" CodeBehind="ModifyPaymentDate.asmx.vb" Class="torriZa.ModifyPaymentDate" %>
