<%@ WebService Language="VB" CodeBehind="cpn.vb" Class="torriZa.ValidateTicket" %>
