<%@ WebService Language="VB" CodeBehind="AddFixedAdjustChargePermit.vb" Class="torriZa.AddFixedAdjustChargePermit" %>
