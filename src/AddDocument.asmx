<%@ WebService Language="VB" CodeBehind="AddDocument.asmx.vb" Class="torriZa.AddDocument" %>
