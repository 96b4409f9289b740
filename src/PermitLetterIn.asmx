<%@ WebService Language="VB" CodeBehind="PermitLetterIn.asmx.vb" Class="torriZa.PermitLetterIn" %>
