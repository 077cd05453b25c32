''' <summary>
''' Reads and writes the controller's selected curve as a one-byte table. InitializeTable picks the
''' command ID from the smart type. ReadData always reads at CURVE_OFFSET, whatever offset it is
''' given. CopyData exchanges the byte with the m_enumSmartCurve field behind the inherited
''' SmartCurve property.
''' </summary>
Public Class SmartCurve
    Inherits cSmartTable

    Private CURVE_OFFSET As Integer = 3

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A smart type not listed here leaves the command ID unchanged.
        Select Case m_enumSmartType
            Case DalnoMex.SmartType.ClassicSmart
                m_intTableCommandID = DalnoMex.Command.SmartCurveClassic
            Case DalnoMex.SmartType.SmartEdul
                m_intTableCommandID = DalnoMex.Command.SmartCurveEdul
            Case DalnoMex.SmartType.SmartEvo
                m_intTableCommandID = DalnoMex.Command.SmartCurveEvo
        End Select

        m_intTotalTableDataSize = 1
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, offset As UShort) As Boolean
        Return MyBase.ReadData(Primary, 0, CURVE_OFFSET)
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' One byte at offset 1 holds the table's curve: a read sets it and a write sends it.
        Dim bytCurve As Byte = m_enumSmartCurve
        DalnoMex.Utilities.ElementConverter(conv_buf, bytCurve, data_direction, 1)
        m_enumSmartCurve = bytCurve
    End Sub

End Class
