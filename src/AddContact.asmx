<%@ WebService Language="VB" CodeBehind="AddContact.asmx.vb" Class="torriZa.AddContact" %>
