' Holds the zero-pressure offset as one Single, read from or written to conv_buf at position 1 in
' the table's IsBigEndian byte order, for table version 1 only; Zero_Pressure exposes the value
' read-only.
Imports SolnoLio
Imports DalnoMex

Public Class ZeroPressure
    Inherits cTable

    Dim zero_press As Single

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 16
    End Sub

    ''' <summary>
    ''' Has the Single type that MainScreen.Pressure takes as its ZeroPressure argument.
    ''' </summary>
    Public ReadOnly Property Zero_Pressure As Single
        Get
            Return zero_press
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 1

        ' No other field follows, so i starting at 1 puts the value at the head of the buffer.
        Utilities.ElementConverter(conv_buf, zero_press, data_direction, i, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return True
    End Function

    Public Overloads Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overloads Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
