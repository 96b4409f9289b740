<%@ WebService Language="VB" CodeBehind="EditViewScratchCardPermit.asmx.vb" Class="torriZa.EditViewScratchCardPermit" %>
