<%@ WebService Language="VB" CodeBehind="MarkAppealWithdrawnTMA2004.asmx.vb" Class="torriZa.MarkAppealWithdrawnTMA2004" %>
