<%@ WebService Language="VB" CodeBehind="ReturnFromStatDecRejectedTMA2004.asmx.vb" Class="torriZa.ReturnFromStatDecRejectedTMA2004" %>
