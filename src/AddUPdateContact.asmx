<%@ WebService Language="VB" CodeBehind="AddUPdateContact.asmx.vb" Class="torriZa.AddUPdateContact" %>
