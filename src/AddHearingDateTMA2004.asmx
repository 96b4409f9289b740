<%@ WebService Language="VB" CodeBehind="AddHearingDateTMA2004.asmx.vb" Class="torriZa.AddHearingDateTMA2004" %>
