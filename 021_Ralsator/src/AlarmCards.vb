''' <summary>
''' Holds one byte, read through AlarmCard, for table command 75 with column headers shown. CopyData
''' passes that byte and conv_buf to DalnoMex.Utilities.ElementConverter only when Table_Version is
''' 1. The grid overrides do nothing except PrepareGridForDisplay, which returns True.
''' </summary>
Public Class AlarmCards
    Inherits SolnoLio.cTable

    Private alarm_card As Byte

    Public ReadOnly Property AlarmCard As Byte
        Get
            Return alarm_card
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 75
        Me._ShowColumnsHeader = True
    End Sub

    ''' <summary>
    ''' Any Table_Version other than 1 leaves both alarm_card and the buffer untouched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        DalnoMex.Utilities.ElementConverter(conv_buf, alarm_card, data_direction, 1)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return True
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
