<%@ WebService Language="VB" CodeBehind="UserProfile.asmx.vb" Class="torriZa.UserProfile" %>
