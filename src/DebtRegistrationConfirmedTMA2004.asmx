<%@ WebService Language="VB" CodeBehind="DebtRegistrationConfirmedTMA2004.asmx.vb" Class="torriZa.DebtRegistrationConfirmedTMA2004" %>
