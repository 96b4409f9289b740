<%@ WebService Language="VB" CodeBehind="SaveHistoryDetails.vb" Class="torriZa.SaveHistoryDetails" %>
