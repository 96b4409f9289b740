<%@ WebService Language="VB" CodeBehind="ConfigurableMark.asmx.vb" Class="torriZa.ConfigurableMark" %>
