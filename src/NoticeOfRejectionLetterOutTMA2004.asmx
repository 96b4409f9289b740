<%@ WebService Language="VB" CodeBehind="NoticeOfRejectionLetterOutTMA2004.asmx.vb" Class="torriZa.NoticeOfRejectionLetterOutTMA2004" %>
