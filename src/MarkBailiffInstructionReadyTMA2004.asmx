<%@ WebService Language="VB" CodeBehind="MarkBailiffInstructionReadyTMA2004.vb" Class="torriZa.MarkBailiffInstructionReadyTMA2004" %>
