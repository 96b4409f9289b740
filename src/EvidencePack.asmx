<%@ WebService Language="VB" CodeBehind="EvidencePack.asmx.vb" Class="torriZa.EvidencePack" %>
