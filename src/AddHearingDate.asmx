<%@ WebService Language="VB" CodeBehind="AddHearingDate.asmx.vb" Class="torriZa.AddHearingDate" %>
