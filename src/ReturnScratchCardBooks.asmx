<%@ WebService Language="VB" CodeBehind="ReturnScratchCardBooks.asmx.vb" Class="torriZa.ReturnScratchCardBooks" %>
