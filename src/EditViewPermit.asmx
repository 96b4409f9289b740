<%@ WebService Language="VB" CodeBehind="EditViewPermit.asmx.vb" Class="torriZa.EditViewPermit" %>
