<%@ WebService Language="VB" CodeBehind="AddNewGroup.vb" Class="torriZa.AddNewGroup" %>
