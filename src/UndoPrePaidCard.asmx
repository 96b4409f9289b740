<%@ WebService Language="VB" CodeBehind="UndoPrePaidCard.asmx.vb" Class="torriZa.UndoPrePaidCard" %>
