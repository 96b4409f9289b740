<%@ WebService Language="VB" CodeBehind="AddFixedAdjustChargeTicket.asmx.vb" Class="torriZa.AddFixedAdjustChargeTicket" %>
