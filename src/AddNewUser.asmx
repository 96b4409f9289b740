<%@ WebService Language="VB" CodeBehind="AddNewUser.asmx.vb" Class="torriZa.AddNewUser" %>
