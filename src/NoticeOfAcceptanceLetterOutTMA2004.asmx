<%@ WebService Language="VB" CodeBehind="NoticeOfAcceptanceLetterOutTMA2004.asmx.vb" Class="torriZa.NoticeOfAcceptanceLetterOutTMA2004" %>
