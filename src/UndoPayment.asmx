<%@ WebService Language="VB" CodeBehind="UndoPayment.asmx.vb" Class="torriZa.UndoPayment" %>
