<%@ WebService Language="VB" CodeBehind="ChangeOwnerAddressCCTVBusLaneTMA2004.asmx.vb" Class="torriZa.ChangeOwnerAddressCCTVBusLaneTMA2004" %>
