<%@ WebService Language="VB" CodeBehind="MarkInAppealTMA2004.asmx.vb" Class="torriZa.MarkInAppealTMA2004" %>
