<%@ WebService Language="VB" CodeBehind="MarkAppealWithdrawn.2.asmx.vb" Class="torriZa.MarkAppealWithdrawn" %>
