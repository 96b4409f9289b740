<%@ WebService Language="VB" CodeBehind="AddPhoto.asmx.vb" Class="torriZa.AddPhoto" %>
