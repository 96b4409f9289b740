<%@ WebService Language="VB" CodeBehind="WS/MarkNoticeOfAcceptanceReadyTMA2004WS.vb" Class="torriZa.WS.MarkNoticeOfAcceptanceReadyTMA2004" %>
