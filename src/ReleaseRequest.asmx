<%@ WebService Language="VB" CodeBehind="ReleaseRequest.asmx.vb" Class="torriZa.ReleaseRequest" %>
