<%@ WebService Language="VB" CodeBehind="ConfigurableAssign.asmx.vb" Class="torriZa.ConfigurableAssign" %>
