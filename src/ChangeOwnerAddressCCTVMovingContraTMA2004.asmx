<%@ WebService Language="VB" CodeBehind="ChangeOwnerAddressCCTVMovingContraTMA2004.asmx.vb" Class="torriZa.ChangeOwnerAddressCCTVMovingContraTMA2004" %>
