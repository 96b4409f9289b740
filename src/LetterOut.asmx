<%@ WebService Language="VB" CodeBehind="LetterOut.asmx.vb" Class="torriZa.LetterOut" %>
