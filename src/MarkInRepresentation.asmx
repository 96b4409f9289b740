<%@ WebService Language="VB" CodeBehind="MarkInRepresentation.vb" Class="torriZa.MarkInRepresentation" %>
