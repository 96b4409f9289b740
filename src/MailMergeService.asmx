<%@ WebService Language="VB" CodeBehind="MailMergeService.asmx.vb" Class="torriZa.MailMergeService" %>
