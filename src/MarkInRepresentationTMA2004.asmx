<%@ WebService Language="VB" CodeBehind="MarkInRepresentationTMA2004.asmx.vb" Class="torriZa.MarkInRepresentationTMA2004" %>
