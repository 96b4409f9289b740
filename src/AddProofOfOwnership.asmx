<%@ WebService Language="VB" CodeBehind="addProofOfOwnership.asmx.vb" Class="torriZa.AddProofOfOwnership" %>
