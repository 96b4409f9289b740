<%@ WebService Language="VB" CodeBehind="addTicket.asmx.vb" Class="torriZa.AddTicket" %>
