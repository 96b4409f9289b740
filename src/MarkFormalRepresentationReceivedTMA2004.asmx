<%@ WebService Language="VB" CodeBehind="BO_MARK_TICKET_FORMAL_RESPONSE_RECEIVED_TMA_2004.vb" Class="torriZa.MarkFormalRepresentationReceivedTMA2004" %>
