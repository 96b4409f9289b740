<%@ WebService Language="VB" CodeBehind="Service.asmx.vb" Class="torriZa.AppealPostponementRequest" %>
