<%@ WebService Language="VB" CodeBehind="markAppealWithdrawn.asmx.vb" Class="torriZa.MarkAppealWithdrawnTMA2004" %>
