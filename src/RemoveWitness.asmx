<%@ WebService Language="VB" CodeBehind="RemoveWitness.Vb" Class="torriZa.RemoveWitness" %>
