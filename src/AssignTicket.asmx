<%@ WebService Language="VB" CodeBehind="AssignTicket.asmx.vb" Class="torriZa.AssignTicket" %>
