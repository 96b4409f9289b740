<%@ WebService Language="VB" CodeBehind="BO_PMS.vb" Class="torriZa.PSService" %>
