<%@ WebService Language="VB" CodeBehind="ConfigurableAction.asmx.vb" Class="torriZa.ConfigurableAction" %>
