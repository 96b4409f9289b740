<%@ WebService Language="VB" CodeBehind="MarkInformalRepresentationAcceptedTMA2004.asmx.vb" Class="torriZa.MarkInformalRepresentationAcceptedTMA2004" %>
