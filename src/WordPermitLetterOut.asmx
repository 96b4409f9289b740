<%@ WebService Language="VB" CodeBehind="WordPermitLetterOut.vb" Class="torriZa.WordPermitLetterOut" %>
