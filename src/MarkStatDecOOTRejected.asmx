<%@ WebService Language="VB" CodeBehind="MarkStatDecOOTRejected.vb" Class="torriZa.MarkStatDecOOTRejected" %>
