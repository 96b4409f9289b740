<%@ WebService Language="VB" CodeBehind="AddAudio.asmx.vb" Class="torriZa.AddAudio" %>
