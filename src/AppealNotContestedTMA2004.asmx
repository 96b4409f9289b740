<%@ WebService Language="VB" CodeBehind="AppealNotContestedTMA2004.asmx.vb" Class="torriZa.AppealNotContestedTMA2004" %>
