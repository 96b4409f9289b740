<%@ WebService Language="VB" CodeBehind="EditTicket.asmx.vb" Class="torriZa.EditTicket" %>
