<%@ WebService Language="VB" CodeBehind="EditPermitGracePeriod.asmx.vb" Class="torriZa.EditPermitGracePeriod" %>
