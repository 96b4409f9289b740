<%@ WebService Language="VB" CodeBehind="CourtResult.asmx.vb" Class="torriZa.CourtResult" %>
