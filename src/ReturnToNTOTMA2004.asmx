<%@ WebService Language="VB" CodeBehind="ReturnToNTOTMA2004.asmx.vb" Class="torriZa.ReturnToNTOTMA2004" %>
