<%@ WebService Language="VB" CodeBehind="PayPermit.asmx.vb" Class="torriZa.PayPermit" %>
