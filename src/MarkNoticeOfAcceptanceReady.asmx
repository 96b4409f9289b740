<%@ WebService Language="VB" CodeBehind="MarkNoticeOfAcceptanceReady.asmx.vb" Class="torriZa.MarkNoticeOfAcceptanceReady" %>
