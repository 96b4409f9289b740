<%@ WebService Language="VB" CodeBehind="PayUnPayTest.asmx.vb" Class="torriZa.PayUnPayTest" %>
