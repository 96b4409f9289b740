<%@ WebService Language="VB" CodeBehind="MarkInRepresentationWithAcknowledgementTMA2004.vb" Class="torriZa.MarkInRepresentationWithAcknowledgementTMA2004" %>
