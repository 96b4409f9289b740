<%@ WebService Language="VB" CodeBehind="UndoPaymentForPermit.vb" Class="torriZa.UndoPaymentForPermit" %>
