<%@ WebService Language="VB" CodeBehind="MarkStatutoryDecReceivedTMA2004.asmx.vb" Class="torriZa.MarkStatutoryDecReceivedTMA2004" %>
