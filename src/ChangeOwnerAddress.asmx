<%@ WebService Language="VB" CodeBehind="ChangeOwnerAddressService.vb" Class="torriZa.ChangeOwnerAddress" %>
