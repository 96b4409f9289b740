<%@ WebService Language="VB" CodeBehind="PrintPermit.vb" Class="torriZa.PrintPermit" %>
