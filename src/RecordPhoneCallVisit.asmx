<%@ WebService Language="VB" CodeBehind="RecordPhoneCallVisit.vb" Class="torriZa.RecordPhoneCallVisit" %>
