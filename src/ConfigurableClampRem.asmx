<%@ WebService Language="VB" CodeBehind="ConfigurableClampRem.asmx.vb" Class="torriZa.ConfigurableClampRem" %>
