<%@ WebService Language="VB" CodeBehind="HHgetPermitData.vb" Class="torriZa.HHgetPermitData" %>
