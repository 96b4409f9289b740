<%@ WebService Language="VB" CodeBehind="WS/RemoveHoldFromTicket.vb" Class="torriZa.WS.RemoveHoldFromTicket" %>
