<%@ WebService Language="VB" CodeBehind="PermitLetterOut.asmx.vb" Class="torriZa.PermitLetterOut" %>
