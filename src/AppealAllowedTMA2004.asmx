<%@ WebService Language="VB" CodeBehind="AppealAllowedTMA2004.vb" Class="torriZa.AppealAllowedTMA2004" %>
