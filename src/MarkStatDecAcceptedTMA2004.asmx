<%@ WebService Language="VB" CodeBehind="MarkStatDecAcceptedTMA2004.asmx.vb" Class="torriZa.MarkStatDecAcceptedTMA2004" %>
