<%@ WebService Language="VB" CodeBehind="AddVideo.vb" Class="torriZa.AddVideo" %>
