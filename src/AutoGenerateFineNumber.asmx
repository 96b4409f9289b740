<%@ WebService Language="VB" CodeBehind="AutoGenerateFineNumber.asmx.vb" Class="torriZa.AutoGenerateFineNumber" %>
