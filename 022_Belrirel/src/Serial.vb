Imports DalnoMex
Imports SolnoLio
''' <summary>
''' Communication table (23): the serial link's baud rate code and the unit's identity, shown as two
''' read-only rows. Written from FarmNet's "Communication" menu entry and Serial_Struct; nothing is
''' written back.
''' </summary>
Public Class Serial
    Inherits SolnoLio.cTable
    Private serial_com As Serial_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 23
        _ShowColumnsHeader = False
        m_strTableName = "TableName_Communication"
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return serial_com.Identity
        End Get
    End Property

    ''' <summary>
    ''' The stored rate code, not bits per second.
    ''' </summary>
    Public ReadOnly Property Baudrate() As Integer
        Get
            Return serial_com.Baud_Rate
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer = 1
        ' Both fields share one cursor, so their order is the buffer order.
        Utilities.ElementConverter(conv_buf, serial_com.Baud_Rate, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, serial_com.Identity, data_direction, i, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim baud_rate As Integer = 1200
        dg_table(0, 0, -1) = Language("PP_Communication0")
        dg_table(1, 0, -1) = Language("PP_Communication1")
        ' The code doubles from 1200: 0 gives 1200, 3 gives 9600.
        For i = 0 To serial_com.Baud_Rate - 1
            baud_rate *= 2
        Next
        dg_table(0, 1, -1) = baud_rate
        dg_table(1, 1, -1) = serial_com.Identity
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

End Class
