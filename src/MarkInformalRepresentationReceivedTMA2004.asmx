<%@ WebService Language="VB" CodeBehind="MarkInformalRepresentationReceivedTMA2004.vb" Class="torriZa.MarkInformalRepresentationReceivedTMA2004" %>
