<%@ WebService Language="VB" CodeBehind="NoticeOfAcceptanceLetterOut.asmx.vb" Class="torriZa.NoticeOfAcceptanceLetterOut" %>
