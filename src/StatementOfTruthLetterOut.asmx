<%@ WebService Language="VB" CodeBehind="StatementOfTruthLetterOut.asmx.vb" Class="torriZa.StatementOfTruthLetterOut" %>
