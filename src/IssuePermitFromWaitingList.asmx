<%@ WebService Language="VB" CodeBehind="WS/IssuePermitFromWaitingListWS.vb" Class="torriZa.WS.IssuePermitFromWaitingList" %>
