<%@ WebService Language="VB" CodeBehind="PutTicketOnHold.asmx.vb" Class="torriZa.PutTicketOnHold" %>
