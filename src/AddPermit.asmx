<%@ WebService Language="VB" CodeBehind="AddPermit.vb" Class="torriZa.AddPermit" %>
