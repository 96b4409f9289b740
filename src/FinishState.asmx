<%@ WebService Language="VB" CodeBehind="FinishState.asmx.vb" Class="torriZa.FinishState" %>
