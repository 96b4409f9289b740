<%@ WebService Language="VB" CodeBehind="MarkNoticeOfRejectionReadyTMA2004.asmx.vb" Class="torriZa.MarkNoticeOfRejectionReadyTMA2004" %>
