''' <summary>
''' Reads one row of analog test inputs and shows them as a read-only grid of one-decimal numbers.
''' CopyData fills a four-element array of Shorts. SetRowsAndColsNum picks three or four columns
''' from the controller type, the AC2000 model or the major version. PrepareGridForDisplay and
''' ConvertDataFromStructureToDataTable both loop over that column count, so it must be set before
''' either runs.
''' </summary>
Public Class TestAnalogInput
    Inherits SolnoLio.cAC2000Table

    Private m_structAnalog As test_Analog_Struct
    Public Sub New()
        MyBase.New()
        m_boolRefreshTable = True  ' In AC2000 we always want the latest data
        MyBase.m_intTableCommandID = Tablesi.TestAnalogInput 'TEST_ANALOG_INPUT_VALUES
        m_structAnalog.init()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim size As Integer = 1
        ' All four values are converted whatever the column count, so the conversion does not
        ' depend on the controller type.
        For i As Integer = 0 To m_structAnalog.Analog.Length - 1
            DalnoMex.Utilities.ElementConverter(conv_buf, m_structAnalog.Analog(i), data_direction, size, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = "(" & (i + 1).ToString() & ")"
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0.0}"
        Next
        ' This is the same test as in SetRowsAndColsNum, and column 3 exists only when that test
        ' gave the grid four columns.
        If ControllerType = 31 Or ACType = DalnoMex.AC2000Type.AC2000Plus Or ControllerVersionMajor >= 8 Then
            dg_display.TheDataGrid.Columns(3).HeaderText = "(P)"
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If ControllerType = 31 Or ACType = DalnoMex.AC2000Type.AC2000Plus Or ControllerVersionMajor >= 8 Then
            m_intTableTotalColumns = 4
        Else
            m_intTableTotalColumns = 3
        End If
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To m_intTableTotalColumns - 1
            ' On three-column controllers only indices 0 to 2 are shown, and the fourth value
            ' stays in the structure.
            dg_table(0, i, -1) = m_structAnalog.Analog(i)
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Structure test_Analog_Struct
        Public Analog() As Short

        Public Sub init()
            ' ReDim with bound 3 gives four elements, indices 0 to 3.
            ReDim Analog(3)
        End Sub
    End Structure
End Class
