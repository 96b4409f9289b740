<%@ WebService Language="VB" CodeBehind="AppealContestedTMA2004.asmx.vb" Class="torriZa.AppealContestedTMA2004" %>
