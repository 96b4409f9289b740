<%@ WebService Language="VB" CodeBehind="MarkStatDecRejectedTMA2004.vb" Class="torriZa.MarkStatDecRejectedTMA2004" %>
