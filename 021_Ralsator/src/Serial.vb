' Shows the controller's serial settings, a baud-rate code and an identity number, as a read-only
' two-row grid for table version 1. CopyDataVer1 moves both fields to or from the buffer, and
' UpdateDataGridVer1 turns the baud-rate code into bits per second. Grid edits never reach the
' struct, since UpdateStruct and ValueValidation do nothing.
Imports SolnoLio
Imports DalnoMex
Public Class Serial
    Inherits SolnoLio.cTable
    Private serial_com As Serial_Struct

    Sub New()
        MyBase.New
        m_intTableCommandID = &H17
        _ShowColumnsHeader = False
        m_strTableName = "TableName_Communication"
    End Sub
    ReadOnly Property ID() As Integer
        Get
            Return serial_com.Identity
        End Get
    End Property
    ''' <summary>
    ''' This returns the raw code, not bits per second.
    ''' </summary>
    ReadOnly Property Baudrate() As Integer
        Get
            Return serial_com.Baud_Rate
        End Get
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
        Else
        End If

    End Sub
    ''' <summary>
    ''' Baud_Rate comes first and Identity second in the buffer, and both share one position counter
    ''' that starts at 1.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim idx As Integer = 1
        ElementConverterA(conv_buf, serial_com.Baud_Rate, data_direction, idx)
        ElementConverterA(conv_buf, serial_com.Identity, data_direction, idx)

    End Sub
    ''' <summary>
    ''' Versions other than 1 fall through and return False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DataGridDisplay) As Boolean

        If (Table_Version = 1) Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DataGridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If (Table_Version = 1) Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 2
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DataGridTable)
        If (Table_Version = 1) Then
            UpdateDataGridVer1(dg_table)
        Else
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DataGridTable)
        Dim i As Integer
        Dim bau_rate As Integer = 1200
        dg_table(0, 0, -1) = Language("PP_Communication0")
        dg_table(1, 0, -1) = Language("PP_Communication1")


        ' The rate doubles from 1200 once per code step, so code 0 gives 1200 and code 3 gives
        ' 9600.
        For i = 0 To serial_com.Baud_Rate - 1
            bau_rate *= 2
        Next

        dg_table(0, 1, -1) = bau_rate
        dg_table(1, 1, -1) = serial_com.Identity

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DataGridTable, ByRef dg_display As DataGridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DataGridTable)

    End Sub

End Class
