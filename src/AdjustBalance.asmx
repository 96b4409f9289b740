<%@ WebService Language="VB" CodeBehind="Reference.vb" Class="torriZa.AdjustBalance" %>
