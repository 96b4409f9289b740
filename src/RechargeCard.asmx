<%@ WebService Language="VB" CodeBehind="RechargeCard.asmx.vb" Class="torriZa.RechargeCard" %>
