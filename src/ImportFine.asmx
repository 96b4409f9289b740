<%@ WebService Language="VB" CodeBehind="ImportFine.asmx.vb" Class="torriZa.ImportFine" %>
