Imports DalnoMex

''' <summary>
''' Property table of a controller history buffer, read before the history itself: the master
''' (data base) signature, the table signature and the controller's current record index. The
''' history read manager takes the signatures by SignatureType and the index through
''' CurrentControllerTableIndex. Each subclass only sets its command ID.
''' </summary>
Public Class HistoryPropertyBaseTable
    Inherits cSignature

    Protected m_intCurrentControllerTableIndex As UInt32

    Public Sub New()
        MyBase.New()
        m_intTotalTableDataSize = 12
    End Sub

    Public Overridable ReadOnly Property CurrentControllerTableIndex As UInt32
        Get
            Return m_intCurrentControllerTableIndex
        End Get
    End Property

    ''' <summary>
    ''' Layout from index 1: master signature, table signature, current index, each a UInt32.
    ''' Each read starts the signature lists anew.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        m_listStrSignature.Clear()
        m_listIntSignature.Clear()
        m_intIndex = 1

        Utilities.ElementConverterA(conv_buf, m_intSignatureValue, data_direction, m_intIndex)
        ConvertSignatureValueToString()

        Utilities.ElementConverterA(conv_buf, m_intSignatureValue, data_direction, m_intIndex)
        ConvertSignatureValueToString()

        Utilities.ElementConverterA(conv_buf, m_intCurrentControllerTableIndex, data_direction, m_intIndex)
    End Sub

End Class

''' <summary>
''' Index table of the older controllers: the controller's current history index is the first
''' Short of the history table itself, so it carries no signatures (GetSignature returns "EMPTY").
''' Subclasses set the command ID and read the index in CopyData.
''' </summary>
Public Class HistoryTableIndex
    Inherits HistoryPropertyBaseTable

    Protected Shadows m_intCurrentControllerTableIndex As Short

    Public Sub New()
        MyBase.New()
        m_intTotalTableDataSize = 2
    End Sub

    Public Overrides ReadOnly Property CurrentControllerTableIndex As UInt32
        Get
            Return CUInt(Math.Max(m_intCurrentControllerTableIndex, 0S))
        End Get
    End Property

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_intCurrentControllerTableIndex, data_direction, 1)
    End Sub

End Class

''' <summary>
''' Index of the day history tables (temperature, humidity, feed, water, mortality, heaters), which
''' keep one record a growth day: the index is the growth day, the first Short of the growth day
''' table (11).
''' </summary>
Public Class DayHistoryTablesIndex
    Inherits HistoryTableIndex

    Public Sub New()
        m_intTableCommandID = 11
    End Sub

End Class

''' <summary>
''' Index of the history view table. ResetControllerIndex writes 0 to it, so the controller starts
''' a new history view after its items were changed.
''' </summary>
Public Class HistoryViewIndex
    Inherits HistoryTableIndex

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = TableCommandsIDs.HistoryView
    End Sub

    Public Function ResetControllerIndex() As Boolean
        m_intCurrentControllerTableIndex = 0
        ReDim conv_buf(m_intTotalTableDataSize)
        Utilities.ElementConverter(conv_buf, m_intCurrentControllerTableIndex, DataDirection.DATA_TO_CONTROLLER, 1)
        Return TransmitData(CByte(m_intControllerID), 0US)
    End Function

End Class
