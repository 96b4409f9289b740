<%@ WebService Language="VB" CodeBehind="Class1.vb" Class="torriZa.AllowAdditionalDays" %>
