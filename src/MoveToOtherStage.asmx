<%@ WebService Language="VB" CodeBehind="MoveToOtherStage.asmx.vb" Class="torriZa.MoveToOtherStage" %>
