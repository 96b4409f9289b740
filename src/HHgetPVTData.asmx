<%@ WebService Language="VB" CodeBehind="HHgetPVTsByReg.asmx.vb" Class="torriZa.HHgetPVTData" %>
