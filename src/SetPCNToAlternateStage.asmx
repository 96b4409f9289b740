<%@ WebService Language="VB" CodeBehind="123.vb" Class="torriZa.SetPCNToAlternateStage" %>
