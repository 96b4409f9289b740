<%@ WebService Language="VB" CodeBehind="MailMergeServiceEx.asmx.vb" Class="torriZa.MailMergeServiceEx" %>
