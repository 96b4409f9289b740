<%@ WebService Language="VB" CodeBehind="AutoGeneratePermitNumber.asmx.vb" Class="torriZa.AutoGeneratePermitNumber" %>
