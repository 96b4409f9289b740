<%@ WebService Language="VB" CodeBehind="NoticeOfRejectionLetterOut.vb" Class="torriZa.NoticeOfRejectionLetterOut" %>
