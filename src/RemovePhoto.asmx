<%@ WebService Language="VB" CodeBehind="BS_RemovePhoto.vb" Class="torriZa.RemovePhoto" %>
