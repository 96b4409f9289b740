<%@ WebService Language="VB" CodeBehind="UnassignTicket.vb" Class="torriZa.UnassignTicket" %>
