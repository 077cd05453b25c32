''' <summary>
''' Keeps 124 alarm status bytes for table command 95. CopyData fills them one by one from conv_buf
''' when Table_Version is 1, and a 1-based default indexer reads them.
''' </summary>
Public Class AlarmStatus
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' An upper bound of 123 gives 124 slots, numbered 0 to 123.
    ''' </summary>
    Private alarm_status(123) As Byte

    Default Public ReadOnly Property Status(ByVal index As Integer) As Object

        Get
            ' Valid indexes are 1 to 124 and map one lower, so Status(1) reads slot 0 and
            ' Status(124) reads slot 123; any other index, including 0, shows a message box and
            ' returns 0.
            If ((index > 0) And (index < 125)) Then
                Return alarm_status(index - 1)
            Else
                MessageBox.Show("No alarm status " & index)
                Return 0
            End If
        End Get

    End Property


    Public Sub New()
        m_intTableCommandID = 95
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer4(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 1
        Dim j As Integer

        ' i starts at 1 and this loop never changes it, so every call receives the same i.
        For j = 1 To 124
            DalnoMex.Utilities.ElementConverterA(conv_buf, alarm_status(j - 1), data_direction, i)
        Next

    End Sub


    ''' <summary>
    ''' With no body this returns False, the Boolean default, unlike the tables that return True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
