<%@ WebService Language="VB" CodeBehind="MarkStatDecRejected.asmx.vb" Class="torriZa.MarkStatDecRejected" %>
