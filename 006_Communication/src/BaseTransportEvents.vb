''' <summary>
''' The rest of BaseTransport: the event numbers the transports raise and the duplicate check used
''' when a consumer registers.
''' </summary>
Partial Public MustInherit Class BaseTransport

    ''' <summary>
    ''' The transports raise these; each one is the TransportEvents (and CommunicationEvents) value
    ''' its consumers registered for: a connect result, a disconnect result, and a link that broke
    ''' while sending or receiving.
    ''' </summary>
    Protected Enum TransportEventType_enum
        TE_PortOpen = TransportEvents.ConnectionProcessComplete
        TE_PortClose = TransportEvents.DisonnectionProcessComplete
        TE_SendData = TransportEvents.CennectionShutDown
    End Enum

    ''' <summary>
    ''' True when the same handler is already registered for the same event.
    ''' </summary>
    Protected Function EventHandlerExist(ByVal Requester As ConsumersEventsHandlers) As Boolean
        For Each Subsrciber In m_objConsumersEventsHandlers
            If Subsrciber.EventRequested = Requester.EventRequested AndAlso Subsrciber.EventsHandler.Equals(Requester.EventsHandler) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
