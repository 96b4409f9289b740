<%@ WebService Language="VB" CodeBehind="CancelAndSendLetter.vb" Class="torriZa.CancelAndSendLetter" %>
