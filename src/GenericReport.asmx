<%@ WebService Language="VB" CodeBehind="GenericReport.asmx.vb" Class="torriZa.GenericReport" %>
