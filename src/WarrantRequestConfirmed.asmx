<%@ WebService Language="VB" CodeBehind="WarrantRequestConfirmed.asmx.vb" Class="torriZa.WarrantRequestConfirmed" %>
