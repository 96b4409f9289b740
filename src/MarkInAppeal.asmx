<%@ WebService Language="VB" CodeBehind="MarkInAppeal.asmx.vb" Class="torriZa.MarkInAppeal" %>
