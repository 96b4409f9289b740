<%@ WebService Language="VB" CodeBehind="appealPostponementRequest.asmx.vb" Class="torriZa.AppealPostponementRequestTMA2004" %>
