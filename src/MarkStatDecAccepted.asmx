<%@ WebService Language="VB" CodeBehind="MarkStatDecAccepted.asmx.vb" Class="torriZa.MarkStatDecAccepted" %>
