<%@ WebService Language="VB" CodeBehind="WordLetterOut.asmx.vb" Class="torriZa.WordLetterOut" %>
