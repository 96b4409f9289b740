<%@ WebService Language="VB" CodeBehind="ChangeOwnerAddressCCTVParkingEnforcementTMA2004.asmx.vb" Class="torriZa.ChangeOwnerAddressCCTVParkingEnforcementTMA2004" %>
