<%@ WebService Language="VB" CodeBehind="ChangePVTRemovalStage.2.vb" Class="torriZa.ChangePVTRemovalStage" %>
