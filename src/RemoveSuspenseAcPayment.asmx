<%@ WebService Language="VB" CodeBehind="RemoveSuspenseAcPayment.asmx.vb" Class="torriZa.RemoveSuspenseAcPayment" %>
