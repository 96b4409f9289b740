<%@ WebService Language="VB" CodeBehind="MarkAppealWithdrawn.asmx.vb" Class="torriZa.MarkAppealWithdrawn" %>
