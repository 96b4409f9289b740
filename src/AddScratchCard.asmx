<%@ WebService Language="VB" CodeBehind="AddScratchCard.vb" Class="torriZa.AddScratchCard" %>
