<%@ WebService Language="VB" CodeBehind="WarrantRequestConfirmedTMA2004.asmx.vb" Class="torriZa.WarrantRequestConfirmedTMA2004" %>
