<%@ WebService Language="VB" CodeBehind="RemovalForceLogOut.asmx.vb" Class="torriZa.RemovalForceLogOut" %>
