<%@ WebService Language="VB" CodeBehind="IssueScratchCardPermit.asmx.vb" Class="torriZa.IssueScratchCardPermit" %>
