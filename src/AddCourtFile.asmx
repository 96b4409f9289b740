<%@ WebService Language="VB" CodeBehind="AddCourtFile.asmx.vb" Class="torriZa.AddCourtFile" %>
