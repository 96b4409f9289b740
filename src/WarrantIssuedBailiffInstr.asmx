<%@ WebService Language="VB" CodeBehind="WarrantIssuedBailiffInstr.vb" Class="torriZa.WarrantIssuedBailiffInstr" %>
