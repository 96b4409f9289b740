<%@ WebService Language="VB" CodeBehind="SuspendedPayment.vb" Class="torriZa.SuspendedPayment" %>
