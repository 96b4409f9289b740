<%@ WebService Language="VB" CodeBehind="RevokePermitScratchCardBooks.asmx.vb" Class="torriZa.RevokePermitScratchCardBooks" %>
