<%@ WebService Language="VB" CodeBehind="restartState.vb" Class="torriZa.RestartState" %>
