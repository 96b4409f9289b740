<%@ WebService Language="VB" CodeBehind="ProcessDVLAVQ5TMA2004.asmx.vb" Class="torriZa.ProcessDVLAVQ5TMA2004" %>
