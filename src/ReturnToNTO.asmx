<%@ WebService Language="VB" CodeBehind="ReturnToNTO.asmx.vb" Class="torriZa.ReturnToNTO" %>
