<%@ WebService Language="VB" CodeBehind="AppealNotContested.vb" Class="torriZa.AppealNotContested" %>
