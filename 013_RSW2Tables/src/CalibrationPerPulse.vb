Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Calibration of feed line 1: the feed weight one pulse of the line's meter stands for, one Single
''' kept in kilos by the controller, as the breeder system table keeps its Food_pulse. It is shown
''' in the user's weight unit and sent back in kilos. The command numbers of the three per-pulse
''' tables are not named anywhere else in the program: 20 to 22 are free RSW2 numbers.
''' </summary>
Public Class Feed1PerPulse
    Inherits cRSW2Table

    Private Const MAX_FEED_PER_PULSE As Single = 65

    Protected m_sngPerPulse As Single
    Protected m_strRowKey As String = "RSW2_Feed1PerPulse_Row0"

    Public Sub New()
        m_intTableCommandID = 20
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    'Copies the data from the communication buffer to the table's structure
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                Utilities.ElementConverter(conv_buf, m_sngPerPulse, data_direction, 1, IsBigEndian)
        End Select
    End Sub

    'Prepares the table's data grid before it is displayed
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                With dg_display
                    .TheDataGrid.Columns(0).ReadOnly = True
                    .ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
                    .ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                    .Item(0, 0) = Language(m_strRowKey)
                End With
        End Select
        Return True
    End Function

    'Sets the number of table's rows and columns of the table
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    'Insert the values from the table structure to the table DataGridView
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                dg_table.AddData(PerPulseToView(m_sngPerPulse), 0, 1)
                UpdateHelpArray(dg_table)
        End Select
    End Sub

    'Update the table's structure according to the values in the DataGridView.
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                m_sngPerPulse = PerPulseToTransmit(dg_table(0, 1))
        End Select
    End Sub

    'Used to check the section's data in the DataGridView before updating the struct
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValidateNumber(row_num, col_num, dg_table, help_array, 0, PerPulseToView(MAX_FEED_PER_PULSE), Language("RSW2_Msg0"))
        End Select
    End Sub

    ''' <summary>
    ''' The controller's value as the grid shows it.
    ''' </summary>
    Protected Overridable Function PerPulseToView(ByVal value As Single) As String
        Return WeightToView(value, False)
    End Function

    ''' <summary>
    ''' The grid's value as the controller keeps it.
    ''' </summary>
    Protected Overridable Function PerPulseToTransmit(ByVal value As Single) As Single
        Return WeightToTransmit(value)
    End Function

End Class

''' <summary>
''' Calibration of feed line 2: the same layout as feed line 1 under its own command.
''' </summary>
Public Class Feed2PerPulse
    Inherits Feed1PerPulse

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 21
        m_strRowKey = "RSW2_Feed2PerPulse_Row0"
    End Sub

End Class

''' <summary>
''' Calibration of the water meter: the litres one pulse stands for, one Single, shown and sent as
''' it is (no weight unit).
''' </summary>
Public Class WaterPerPulse
    Inherits Feed1PerPulse

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 22
        m_strRowKey = "RSW2_WaterPerPulse_Row0"
    End Sub

    Protected Overrides Function PerPulseToView(ByVal value As Single) As String
        Return String.Format("{0:0.000}", value)
    End Function

    Protected Overrides Function PerPulseToTransmit(ByVal value As Single) As Single
        Return value
    End Function

End Class
