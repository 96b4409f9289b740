<%@ WebService Language="VB" CodeBehind="MarkNoticeOfRejectionReady.asmx.vb" Class="torriZa.MarkNoticeOfRejectionReady" %>
