<%@ WebService Language="VB" CodeBehind="EditGroup.asmx.vb" Class="torriZa.EditGroup" %>
