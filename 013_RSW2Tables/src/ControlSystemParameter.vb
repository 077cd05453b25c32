' Keeps one table of system parameters and moves it between a raw buffer, a two-column grid and
' back again. CopyData reads or writes the buffer field by field in a fixed order.
' ConvertDataFromStructureToDataTable fills grid rows 0–7 from the structure, UpdateStruct reads
' the edited grid back into it, and ValueValidation range-checks the numeric rows against
' help_array, which UpdateHelpArray fills when the grid is loaded. Every public override here does
' its work only when Table_Version is 3; otherwise it leaves the structure and grid untouched.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class ControlSystemParameter
    Inherits cRSW2Table
    Private m_dgt As datagridTable
    ''' <summary>
    ''' Low_Limit starts as Nothing until Initialize is called on this field, so the constructor
    ''' must call it before any copy or grid step.
    ''' </summary>
    Private m_structParameter_Struct As SystemParameter_Struct

    Public ReadOnly Property FeedByQty As Byte
        Get
            Return m_structParameter_Struct.Feed_By_Qty
        End Get
    End Property

    Public ReadOnly Property FeedCycle As Byte
        Get
            Return m_structParameter_Struct.Feed_Cycle
        End Get
    End Property

    ''' <summary>
    ''' The fields are declared in the same order that CopyDataVer3 converts them, which keeps the
    ''' declaration and the buffer layout easy to compare.
    ''' </summary>
    Structure SystemParameter_Struct
        Public Resume_time As Byte
        Public Midnight As Byte
        Public kg_lb As Byte
        Public Feed_By_Qty As Byte
        Public Feed_Cycle As Byte

        Public Min_Fill As Single

        Public Low_Limit() As Single

        Public Fill_Detection As Single

        Public Sub Initialize()
            ' ReDim with upper bound 1 gives two elements, which matches the Low_Limit(0) and
            ' Low_Limit(1) accesses elsewhere.
            ReDim Low_Limit(1)
        End Sub
    End Structure


    Sub New()
        ' The structure is a value-type field, so Initialize runs on this instance's own copy and
        ' its array stays with this object.
        m_structParameter_Struct.Initialize()
        m_intTableCommandID = 13
        _ShowColumnsHeader = False
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If (Table_Version = 3) Then
            Call CopyDataVer3(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        ' The same index goes to every converter call in turn, so the order of the calls below
        ' fixes the buffer layout; reordering them would shift which bytes fill which field.
        Dim index As Integer = 1

        '      ================ system parameters ================ (first parameter)	
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Resume_time, data_direction, index, IsBigEndian) 'resume    
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Midnight, data_direction, index, IsBigEndian) 'midnight       
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.kg_lb, data_direction, index, IsBigEndian) 'kg_lb             
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Feed_By_Qty, data_direction, index, IsBigEndian) 'Feed_By_Qty       
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Feed_Cycle, data_direction, index, IsBigEndian) 'Feed_Cycle        
        ' Min_Fill is a Single and comes after the five Byte fields.
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Min_Fill, data_direction, index, IsBigEndian) 'Min_Fill        
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Low_Limit(0), data_direction, index, IsBigEndian) 'Low_Limit0      
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Low_Limit(1), data_direction, index, IsBigEndian) 'Low_Limit1      
        Utilities.ElementConverter(conv_buf, m_structParameter_Struct.Fill_Detection, data_direction, index, IsBigEndian) 'Fill_Detection   
        'after reading the weight units we need to set the correct string inside the datagrid
        weight_unit = CType(m_structParameter_Struct.kg_lb, WeightUnits)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If (Table_Version = 3) Then
            Return (DisplayDataGridVer3(dg_display))
        Else
            ' Other versions get no grid setup but still report success.
            Return (True)
        End If

    End Function

    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean

        With dg_display
            'set first column as read-only
            .TheDataGrid.Columns(0).ReadOnly = True
            'set title text alignment
            .ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            'set data text alignment
            .ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

            'set the combo box  cells
            '==========================
            'set cell presentation
            .CellPresentation(5, 1) = New DataGridViewComboBoxCell
            ' Rows 5 and 6 are always combo boxes, while row 7 depends on m_boolRSW2Feed_By_Qty.
            .CellPresentation(6, 1) = New DataGridViewComboBoxCell

            If (Not m_boolRSW2Feed_By_Qty) Then
                ' Here row 7 keeps its default cell type and is locked; UpdateStructVer3 checks
                ' for a text-box cell to handle exactly this case.
                .TheDataGrid.Rows(7).Cells(1).ReadOnly = True
            Else
                .TheDataGrid.Rows(7).Cells(1).ReadOnly = False
                .CellPresentation(7, 1) = New DataGridViewComboBoxCell
            End If



            'add data to first column
            .Item(0, 0) = Language("RSW2_Sys_Param1")
            ' The label order must match the row order that UpdateDataGridVer3 and
            ' ValueValidationVer3 use.
            .Item(1, 0) = Language("RSW2_Sys_Param2")
            .Item(2, 0) = Language("RSW2_Sys_Param3")
            .Item(3, 0) = Language("RSW2_Sys_Param4")
            .Item(4, 0) = Language("RSW2_Sys_Param5")
            .Item(5, 0) = Language("RSW2_Sys_Param6")
            .Item(6, 0) = Language("RSW2_Sys_Param7")
            .Item(7, 0) = Language("RSW2_Sys_Param8")

            'add optional values to cell in combo box (if any)
            '==================================================
            .ComboCellList(5, 1) = Language("RSW2_Unit0")
            ' Entries are given in suffix order 0 then 1, the same suffixes that
            ' UpdateDataGridVer3 builds from the stored byte.
            .ComboCellList(5, 1) = Language("RSW2_Unit1")

            .ComboCellList(6, 1) = Language("RSW2_NO_YES0")
            .ComboCellList(6, 1) = Language("RSW2_NO_YES1")

            .ComboCellList(7, 1) = Language("RSW2_NO_YES0")
            .ComboCellList(7, 1) = Language("RSW2_NO_YES1")

        End With

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Eight rows cover indices 0–7, one per label set in DisplayDataGridVer3.
        m_intTableTotalRows = 8
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If (Table_Version = 3) Then
            Call UpdateDataGridVer3(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)

        With dg_table
            'add number value


            .AddData((m_structParameter_Struct.Min_Fill), (0), (1))
            ' The grid order differs from the buffer order. Midnight has no row, so it keeps
            ' whatever CopyData last read and is written back unchanged.
            .AddData((m_structParameter_Struct.Resume_time), (1), (1))
            .AddData((m_structParameter_Struct.Low_Limit(0)), (2), (1))
            .AddData((m_structParameter_Struct.Low_Limit(1)), (3), (1))
            .AddData((m_structParameter_Struct.Fill_Detection), (4), (1))

            'add text value
            .AddData((Language("RSW2_Unit" & m_structParameter_Struct.kg_lb)), (5), (1))
            ' Feed_By_Qty = 0 looks up "RSW2_NO_YES0".
            .AddData((Language("RSW2_NO_YES" & CStr(m_structParameter_Struct.Feed_By_Qty))), (6), (1))
            .AddData((Language("RSW2_NO_YES" & CStr(m_structParameter_Struct.Feed_Cycle))), (7), (1))
            ' This snapshot of the grid lets ValueValidationVer3 restore a cell after a rejected
            ' edit.
            UpdateHelpArray(dg_table)
        End With
        'mimic datagrid tabels in help_array
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If (Table_Version = 3) Then
            Call UpdateStructVer3(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Grid cells go into the fields by implicit conversion, so a non-numeric cell would fail
        ' here; ValueValidation guards only the range.
        m_structParameter_Struct.Min_Fill = dg_table(0, 1)
        m_structParameter_Struct.Resume_time = dg_table(1, 1)

        m_structParameter_Struct.Low_Limit(0) = dg_table(2, 1)
        m_structParameter_Struct.Low_Limit(1) = dg_table(3, 1)
        m_structParameter_Struct.Fill_Detection = dg_table(4, 1)

        ' The combo rows are read from dg_display rather than dg_table.
        m_structParameter_Struct.kg_lb = dg_display(5, 1)

        m_structParameter_Struct.Feed_By_Qty = dg_display(6, 1)
        If (dg_display.CellPresentation(7, 1).GetType.Name = "DataGridViewTextBoxCell") Then
            m_structParameter_Struct.Feed_Cycle = 0
            ' In the text-box case, only text equal to the localized "yes" string gives 1; any
            ' other text gives 0.
            If (dg_table(7, 1) = Language("RSW2_NO_YES1")) Then
                m_structParameter_Struct.Feed_Cycle = 1
            End If
        Else
            m_structParameter_Struct.Feed_Cycle = dg_display(7, 1)
        End If
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As System.Collections.Generic.List(Of Object))
        ' The three values are added in a fixed order, so any reader of VariablesList depends on
        ' their positions.
        VariablesList.Add(m_structParameter_Struct.kg_lb)
        VariablesList.Add(m_structParameter_Struct.Feed_By_Qty)
        VariablesList.Add(m_structParameter_Struct.Feed_Cycle)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If (Table_Version = 3) Then
            Call ValueValidationVer3(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim nMin As Object = 0
        Dim nMax As Object = 0
        Dim CurValue As Object = dg_table(row_num, col_num)
        'only these(0 to 4) rows are numbers other will remain 
        If (row_num > 4 And row_num < 8) Then
            Exit Sub
        End If

        Select Case row_num
            Case 0
                ' For example, a Min_Fill of 100 is outside 150–2000, so a message shows and the
                ' cell reverts to its help_array value.
                nMin = 150
                nMax = 2000
            Case 1
                nMin = 0
                nMax = 99
            Case 2, 3
                nMin = 0
                nMax = 65000
            Case 4
                nMin = 0
                nMax = 1000
        End Select

        If (Not Utilities.CheckMinMaxValue(CurValue, nMin, nMax)) Then
            Utilities.ShowMinMaxMsg(Language("RSW2_Msg0"), nMin, nMax)
            ' The last accepted value comes back from help_array, so the grid never keeps an
            ' out-of-range number.
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The accepted value becomes the new fallback for later rejected edits in this cell.
            help_array(row_num, col_num) = CurValue
        End If
    End Sub
End Class
