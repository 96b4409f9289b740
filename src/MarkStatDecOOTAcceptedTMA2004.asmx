<%@ WebService Language="VB" CodeBehind="MarkStatDecOOTAcceptedTMA2004.asmx.vb" Class="torriZa.MarkStatDecOOTAcceptedTMA2004" %>
