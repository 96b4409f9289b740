<%@ WebService Language="VB" CodeBehind="WS/letterIn.vb" Class="torriZa.WS.LetterIn" %>
