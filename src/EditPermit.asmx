<%@ WebService Language="VB" CodeBehind="EditPermit.asmx.vb" Class="torriZa.EditPermit" %>
