<%@ WebService Language="VB" CodeBehind="AddWitness.vb" Class="torriZa.AddWitness" %>
