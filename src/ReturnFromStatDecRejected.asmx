<%@ WebService Language="VB" CodeBehind="ReturnFromStatDecRejected.asmx.vb" Class="torriZa.ReturnFromStatDecRejected" %>
