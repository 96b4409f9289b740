<%@ WebService Language="VB" CodeBehind="UndoLastAction.vb" Class="torriZa.UndoLastAction" %>
