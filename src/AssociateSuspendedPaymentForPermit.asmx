<%@ WebService Language="VB" CodeBehind="AssociateSuspendedPaymentForPermit.vb" Class="torriZa.AssociateSuspendedPaymentForPermit" %>
