<%@ WebService Language="VB" CodeBehind="CPMSWSTest.asmx.vb" Class="torriZa.CPMSWSTest" %>
