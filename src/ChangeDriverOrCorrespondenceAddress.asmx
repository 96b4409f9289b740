<%@ WebService Language="VB" CodeBehind="ChangeDriverOrCorrespondenceAddress.asmx.vb" Class="torriZa.ChangeDriverOrCorrespondenceAddress" %>
