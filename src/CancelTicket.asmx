<%@ WebService Language="VB" CodeBehind="BS_CancelTicket.vb" Class="torriZa.CancelTicket" %>
