<%@ WebService Language="VB" CodeBehind="AppealAllowed.asmx.vb" Class="torriZa.AppealAllowed" %>
