<%@ WebService Language="VB" CodeBehind="ChangeOwnerAddressTMA2004.asmx.vb" Class="torriZa.ChangeOwnerAddressTMA2004" %>
