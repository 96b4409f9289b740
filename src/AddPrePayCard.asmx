<%@ WebService Language="VB" CodeBehind="AddPrePayCard.asmx.vb" Class="torriZa.AddPrePayCard" %>
