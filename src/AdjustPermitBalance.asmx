<%@ WebService Language="VB" CodeBehind="New_adjustpermitbalance.VB" Class="torriZa.AdjustPermitBalance" %>
