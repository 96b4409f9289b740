<%@ WebService Language="VB" CodeBehind="EditUser.asmx.vb" Class="torriZa.EditUser" %>
