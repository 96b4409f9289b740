<%@ WebService Language="VB" CodeBehind="ConfigurableCase.asmx.vb" Class="torriZa.ConfigurableCase" %>
