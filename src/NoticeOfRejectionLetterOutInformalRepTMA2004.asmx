<%@ WebService Language="VB" CodeBehind="NoticeOfRejectionLetterOutInformalRepTMA2004.asmx.vb" Class="torriZa.NoticeOfRejectionLetterOutInformalRepTMA2004" %>
