<%@ WebService Language="VB" CodeBehind="PayScratchCardPermit.vb" Class="torriZa.PayScratchCardPermit" %>
