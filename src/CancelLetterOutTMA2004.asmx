<%@ WebService Language="VB" CodeBehind="CancelLetterOutTMA2004.asmx.vb" Class="torriZa.CancelLetterOutTMA2004" %>
