<%@ WebService Language="VB" CodeBehind="A_Notice_Act_NOA_LII_TMA_2004.vb" Class="torriZa.NOALetterOutInformalRepresentationTMA2004" %>
