<%@ WebService Language="VB" CodeBehind="ReturnFromWriteOff.vb" Class="torriZa.ReturnFromWriteOff" %>
