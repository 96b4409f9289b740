<%@ WebService Language="VB" CodeBehind="DebtRegistrationConfirmed.asmx.vb" Class="torriZa.DebtRegistrationConfirmed" %>
