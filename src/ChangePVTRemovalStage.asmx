<%@ WebService Language="VB" CodeBehind="ChangePVTRemovalStage.asmx.vb" Class="torriZa.ChangePVTRemovalStage" %>
