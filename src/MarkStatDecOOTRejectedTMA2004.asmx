<%@ WebService Language="VB" CodeBehind="MarkStatDecOOTRejectedTMA2004.asmx.vb" Class="torriZa.MarkStatDecOOTRejectedTMA2004" %>
