<%@ WebService Language="VB" CodeBehind="PayScratchCard.asmx.vb" Class="torriZa.PayScratchCard" %>
