<%@ WebService Language="VB" CodeBehind="ChangeOwnerAddressPCNNotServedTMA2004.asmx.vb" Class="torriZa.ChangeOwnerAddressPCNNotServedTMA2004" %>
