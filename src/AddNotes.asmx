<%@ WebService Language="VB" CodeBehind="AddNotes.vb" Class="torriZa.AddNotes" %>
