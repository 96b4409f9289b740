<%@ WebService Language="VB" CodeBehind="WriteOff.asmx.vb" Class="torriZa.WriteOff" %>
