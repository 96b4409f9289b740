<%@ WebService Language="VB" CodeBehind="BS_CloseFine.vb" Class="torriZa.CloseFine" %>
