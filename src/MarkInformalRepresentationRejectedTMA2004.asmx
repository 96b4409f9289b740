<%@ WebService Language="VB" CodeBehind="MarkInformalRepresentationRejectedTMA2004.vb" Class="torriZa.MarkInformalRepresentationRejectedTMA2004" %>
