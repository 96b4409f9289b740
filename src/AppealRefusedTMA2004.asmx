<%@ WebService Language="VB" CodeBehind="AppealRefusedTMA2004.asmx.vb" Class="torriZa.AppealRefusedTMA2004" %>
