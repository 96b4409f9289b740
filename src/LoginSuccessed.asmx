<%@ WebService Language="VB" CodeBehind="LoginSuccessed.asmx.vb" Class="torriZa.LoginSuccessed" %>
