' Maps a cooling-pad settings record between a byte buffer and a two-column editing grid, using
' one of two layouts chosen by Table_Version. Version 1 uses the base record, and every other
' version uses the subclass that adds four per-pad minimum levels. InitializeTable must run first,
' because it creates the record that every property and routine shares; until then the field is
' Nothing. CopyData moves fields between the record and conv_buf,
' ConvertDataFromStructureToDataTable fills the grid from the record, and UpdateStruct writes
' edited cells back. For each version and ventilation mode, the row count, cell formats, labels
' and read-back rows must agree, since every routine addresses rows by fixed index.
Imports DalnoMex

Partial Public Class Sys_CoolPad
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Used for every Table_Version except 1. It keeps all base fields, so shared fields can always
    ''' be read through a Sys_CoolPad_Struct reference, and casts to this class are needed only for
    ''' the pad levels.
    ''' </summary>
    Private Class Sys_CoolPad_Struct_Ver2
        Inherits Sys_CoolPad_Struct
        ''' <summary>
        ''' An upper bound of 3 gives four elements, indexes 0 to 3. They match CoolMinLevelPad1 to
        ''' 4, the four buffer bytes after Cool_Flush_Duration in CopyDataVer2, and grid rows 3 to 6
        ''' in bi-level mode.
        ''' </summary>
        Public Cool_Min_Level_Pad(3) As Byte
    End Class

    ''' <summary>
    ''' The version-1 record. The declaration order here does not set the buffer order; only the
    ''' call sequence in CopyDataVer1 and CopyDataVer2 does.
    ''' </summary>
    Private Class Sys_CoolPad_Struct
        Public Cool_Flush_Duration As Byte
        Public Cool_Min_Level As Byte
        Public Cool_Flush_Time As Short
        Public Cool_Temp_Hyst As Single
        Public Cool_Hum_Hyst As Single
        Public Cool_PadDiff As Single
    End Class

    ''' <summary>
    ''' Holds either record class, as picked by InitializeTable, and stays Nothing until that runs.
    ''' </summary>
    Private m_structCoolPad As Sys_CoolPad_Struct
    Public Sub New()
        MyBase.New()
        ' Sets identity and display flags for the base class. The record is not created here, so
        ' InitializeTable has to be called before any property, copy or grid routine.
        Me.m_intTableCommandID = 106
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
        Me.enable_send_to = True
    End Sub


    Public Property CoolMinLevelPad1() As Byte
        Get
            ' Valid only when InitializeTable has stored a Sys_CoolPad_Struct_Ver2, that is, when
            ' Table_Version is not 1. With a version-1 record the CType cast throws
            ' InvalidCastException. The same rule applies to the three pad properties below.
            Return CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(0)
        End Get
        Set(ByVal Value As Byte)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(0) = Value
        End Set
    End Property

    Public Property CoolMinLevelPad2() As Byte
        Get
            Return CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(1)
        End Get
        Set(ByVal Value As Byte)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(1) = Value
        End Set
    End Property

    Public Property CoolMinLevelPad3() As Byte
        Get
            Return CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(2)
        End Get
        Set(ByVal Value As Byte)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(2) = Value
        End Set
    End Property


    Public Property CoolMinLevelPad4() As Byte
        Get
            Return CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(3)
        End Get
        Set(ByVal Value As Byte)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(3) = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the stored value directly. The grid instead converts it with DiffToView for display
    ''' and DiffToTransmit on edit, and this property skips both conversions.
    ''' </summary>
    Public Property CoolPadDiff() As Single
        Get
            Return Me.m_structCoolPad.Cool_PadDiff
        End Get
        Set(ByVal Value As Single)
            Me.m_structCoolPad.Cool_PadDiff = Value
        End Set
    End Property

    Public Property CoolHumHyst() As Single
        Get
            Return Me.m_structCoolPad.Cool_Hum_Hyst
        End Get
        Set(ByVal Value As Single)
            Me.m_structCoolPad.Cool_Hum_Hyst = Value
        End Set
    End Property


    Public Property CoolTempHyst() As Single
        Get
            Return Me.m_structCoolPad.Cool_Temp_Hyst
        End Get
        Set(ByVal Value As Single)
            Me.m_structCoolPad.Cool_Temp_Hyst = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Short. The grid turns it into a time string with FromNumToTime and back
    ''' with FromTimeToNum.
    ''' </summary>
    Public Property CoolFlushTime() As Short
        Get
            Return Me.m_structCoolPad.Cool_Flush_Time
        End Get
        Set(ByVal Value As Short)
            Me.m_structCoolPad.Cool_Flush_Time = Value
        End Set
    End Property

    ''' <summary>
    ''' Carried only by the version-1 buffer layout. CopyDataVer2 never reads or writes it, so with
    ''' a version-2 record it keeps whatever was last set here, starting from 0.
    ''' </summary>
    Public Property CoolMinLevel() As Byte
        Get
            Return Me.m_structCoolPad.Cool_Min_Level
        End Get
        Set(ByVal Value As Byte)
            Me.m_structCoolPad.Cool_Min_Level = Value
        End Set
    End Property


    Public Property CoolFlushDuration() As Byte
        Get
            Return Me.m_structCoolPad.Cool_Flush_Duration
        End Get
        Set(ByVal Value As Byte)
            Me.m_structCoolPad.Cool_Flush_Duration = Value
        End Set
    End Property

    ''' <summary>
    ''' The base class runs first, and only then is Table_Version read, so the record type follows
    ''' the version in effect after base initialisation. Version 1 gets the base record, and any
    ''' other value, including 0 or anything above 2, gets the Ver2 record. Each call replaces the
    ''' record with a fresh one whose fields are all 0.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case Me.Table_Version
            Case 1
                m_structCoolPad = New Sys_CoolPad_Struct
            Case Else
                m_structCoolPad = New Sys_CoolPad_Struct_Ver2
        End Select
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Uses the same version split as InitializeTable, so the buffer layout always matches the
        ' record type created there.
        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer2(data_direction)
        End Select
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' index starts at 1, and the same variable goes to every call. The call order gives the
        ' field order in conv_buf: duration, minimum level, flush time, then the three Singles.
        Dim index As Integer = 1
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Flush_Duration, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Min_Level, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Flush_Time, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Temp_Hyst, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Hum_Hyst, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_PadDiff, data_direction, index)
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        ' Only byte_send(0) is used, as the one-byte slot after the four pad levels. As a new Byte
        ' array it holds 0 when sending, and anything read into it is dropped when the method
        ' returns.
        Dim byte_send(3) As Byte
        Dim index As Integer = 1


        ' The layout is duration, four pad levels, one spare byte, flush time, temperature
        ' hysteresis, humidity hysteresis, then pad difference. Cool_Min_Level has no slot here.
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Flush_Duration, data_direction, index)

        Utilities.ElementConverterA(conv_buf, CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(0), data_direction, index)
        Utilities.ElementConverterA(conv_buf, CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(1), data_direction, index)
        Utilities.ElementConverterA(conv_buf, CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(2), data_direction, index)
        Utilities.ElementConverterA(conv_buf, CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(3), data_direction, index)


        ' This call keeps a slot for the spare byte. Removing it would change where
        ' Cool_Flush_Time and every later field fall in the buffer.
        Utilities.ElementConverterA(conv_buf, byte_send(0), data_direction, index)

        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Flush_Time, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Temp_Hyst, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_Hum_Hyst, data_direction, index)
        Utilities.ElementConverterA(conv_buf, Me.m_structCoolPad.Cool_PadDiff, data_direction, index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Version 1 gets the six-row bi-level formats; every other version gets the ten-row set
        ' with a heading row.
        Select Case Me.Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else
                Return DisplayDataGridVer2(dg_display)
        End Select
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds labels and is made read-only, and column 1 holds values. In bi-level mode
        ' the six formats follow the row order of UpdateDataGridVer1: one decimal place for the
        ' two DiffToView values at rows 0 and 4, 00:00 for flush time at row 2, and whole numbers
        ' elsewhere.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        If Me.m_enumVentMode = VentMode.eBiLevel Then
            'Build datagrid
            dg_display.CellFormat(0, 1) = "{0:0.0}"
            dg_display.CellFormat(1, 1) = "{0:0}"
            dg_display.CellFormat(2, 1) = "{0:00:00}"
            dg_display.CellFormat(3, 1) = "{0:0}"
            dg_display.CellFormat(4, 1) = "{0:0.0}"
            dg_display.CellFormat(5, 1) = "{0:0}"
        Else
            'Build datagrid
            dg_display.CellFormat(0, 1) = "{0:0}"
            dg_display.CellFormat(1, 1) = "{0:00:00}"
            dg_display.CellFormat(2, 1) = "{0:0}"
        End If
        Return True
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        ' In bi-level mode, rows 0 to 2 hold the hysteresis and pad difference values, rows 3 to 6
        ' the four pad levels, row 7 a heading, and rows 8 and 9 the flush time and duration.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        If Me.m_enumVentMode = VentMode.eBiLevel Then
            'Build datagrid
            dg_display.CellFormat(0, 1) = "{0:0.0}"
            dg_display.CellFormat(1, 1) = "{0:0}"
            dg_display.CellFormat(2, 1) = "{0:0.0}"

            dg_display.CellFormat(3, 1) = "{0:0}"
            dg_display.CellFormat(4, 1) = "{0:0}"
            dg_display.CellFormat(5, 1) = "{0:0}"
            dg_display.CellFormat(6, 1) = "{0:0}"
            ' Row 7 is a label-only heading. UpdateDataGridVer2 gives it no value and
            ' UpdateStructVer2 never reads it, yet it still counts toward the ten rows.
            dg_display.SetRowAsHeader(7, 0)

            dg_display.CellFormat(8, 1) = "{0:00:00}"
            dg_display.CellFormat(9, 1) = "{0:0}"
        Else
            'Build datagrid
            dg_display.CellFormat(0, 1) = "{0:0}"
            dg_display.CellFormat(1, 1) = "{0:00:00}"
            dg_display.CellFormat(2, 1) = "{0:0}"
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Each count is the highest row index used plus one. Bi-level version 1 fills rows 0 to 5,
        ' giving 6. Bi-level later versions use rows 0 to 9, heading row 7 included, giving 10.
        ' Any version outside bi-level mode uses rows 0 to 2, giving 3.
        If m_enumVentMode = VentMode.eBiLevel Then
            Select Case Me.Table_Version
                Case 1
                    m_intTableTotalRows = 6
                Case Else
                    m_intTableTotalRows = 10
            End Select
        Else
            m_intTableTotalRows = 3
        End If
        m_intTableTotalColumns = 2
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Fills the labels and values for the current version, then refreshes the help array from
        ' the filled table.
        Select Case Me.Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else
                UpdateDataGridVer2(dg_table)
        End Select
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        If m_enumVentMode = VentMode.eBiLevel Then
            ' Labels come from Language with keys named after the record fields. Values are placed
            ' with AddData(value, row, column), always in column 1 at the same row as their label.
            dg_table.Cell(0, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            dg_table.Cell(1, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            dg_table.Cell(2, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            dg_table.Cell(3, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
            dg_table.Cell(4, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
            dg_table.Cell(5, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")

            ' Temperature hysteresis and pad difference pass through DiffToView here and through
            ' DiffToTransmit in UpdateStructVer1. The grid therefore shows the converted form
            ' while the record keeps the transmitted form.
            dg_table.AddData(Me.DiffToView(Me.m_structCoolPad.Cool_Temp_Hyst), 0, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Hum_Hyst, 1, 1)
            dg_table.AddData(Utilities.FromNumToTime(Me.m_structCoolPad.Cool_Flush_Time), 2, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Flush_Duration, 3, 1)
            dg_table.AddData(Me.DiffToView(Me.m_structCoolPad.Cool_PadDiff), 4, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Min_Level, 5, 1)
        Else
            ' Outside bi-level mode, Cool_Temp_Hyst, Cool_PadDiff and Cool_Min_Level are neither
            ' shown nor read back. They keep their last loaded values, and CopyData still carries
            ' them.
            dg_table.Cell(0, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            dg_table.Cell(1, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            dg_table.Cell(2, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")

            dg_table.AddData(Me.m_structCoolPad.Cool_Hum_Hyst, 0, 1)
            dg_table.AddData(Utilities.FromNumToTime(Me.m_structCoolPad.Cool_Flush_Time), 1, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Flush_Duration, 2, 1)
        End If
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        If m_enumVentMode = VentMode.eBiLevel Then
            dg_table.Cell(0, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            dg_table.Cell(1, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            dg_table.Cell(2, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")

            ' Rows 3 to 6 label pad levels 0 to 3 in the Ver2 array. Row 7 gets only a label,
            ' which DisplayDataGridVer2 turns into a heading.
            dg_table.Cell(3, 0) = Language("Sys_CoolPad_Struct.CoolPad1")
            dg_table.Cell(4, 0) = Language("Sys_CoolPad_Struct.CoolPad2")
            dg_table.Cell(5, 0) = Language("Sys_CoolPad_Struct.CoolPad3")
            dg_table.Cell(6, 0) = Language("Sys_CoolPad_Struct.CoolPad4")
            dg_table.Cell(7, 0) = Language("Sys_CoolPad_Struct.CoolPadFlash")


            dg_table.Cell(8, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            dg_table.Cell(9, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")

            dg_table.AddData(Me.DiffToView(Me.m_structCoolPad.Cool_Temp_Hyst), 0, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Hum_Hyst, 1, 1)
            dg_table.AddData(Me.DiffToView(Me.m_structCoolPad.Cool_PadDiff), 2, 1)

            dg_table.AddData(CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(0), 3, 1)
            dg_table.AddData(CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(1), 4, 1)
            dg_table.AddData(CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(2), 5, 1)
            dg_table.AddData(CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(3), 6, 1)

            ' No AddData targets row 7, so flush time and duration land on rows 8 and 9. This
            ' stays in line with DisplayDataGridVer2 and UpdateStructVer2.
            dg_table.AddData(Utilities.FromNumToTime(Me.m_structCoolPad.Cool_Flush_Time), 8, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Flush_Duration, 9, 1)
        Else
            dg_table.Cell(0, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            dg_table.Cell(1, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            dg_table.Cell(2, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")

            dg_table.AddData(Me.m_structCoolPad.Cool_Hum_Hyst, 0, 1)
            dg_table.AddData(Utilities.FromNumToTime(Me.m_structCoolPad.Cool_Flush_Time), 1, 1)
            dg_table.AddData(Me.m_structCoolPad.Cool_Flush_Duration, 2, 1)
        End If
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Uses the same version split as the other overrides, so edits are read back with the row
        ' layout used to fill the grid.
        Select Case Me.Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else
                UpdateStructVer2(dg_table, dg_display)
        End Select
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        If Me.m_enumVentMode = VentMode.eBiLevel Then
            ' Reverses UpdateDataGridVer1 by reading column 1 at the same rows. Flush time goes
            ' back through FromTimeToNum, and the two difference values through DiffToTransmit.
            Me.m_structCoolPad.Cool_Temp_Hyst = Me.DiffToTransmit(dg_table.Cell(0, 1))
            Me.m_structCoolPad.Cool_Hum_Hyst = dg_table.Cell(1, 1)
            Me.m_structCoolPad.Cool_Flush_Time = Utilities.FromTimeToNum(dg_table.Cell(2, 1))
            Me.m_structCoolPad.Cool_Flush_Duration = dg_table.Cell(3, 1)
            Me.m_structCoolPad.Cool_PadDiff = Me.DiffToTransmit(dg_table.Cell(4, 1))
            Me.m_structCoolPad.Cool_Min_Level = dg_table.Cell(5, 1)
        Else
            ' Only these three rows are read back; every other field in the record stays as it
            ' was.
            Me.m_structCoolPad.Cool_Hum_Hyst = dg_table.Cell(0, 1)
            Me.m_structCoolPad.Cool_Flush_Time = Utilities.FromTimeToNum(dg_table.Cell(1, 1))
            Me.m_structCoolPad.Cool_Flush_Duration = dg_table.Cell(2, 1)
        End If
    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        If Me.m_enumVentMode = VentMode.eBiLevel Then
            ' Reads rows 0 to 2 first, then rows 3 to 6 into pad levels 0 to 3. Row 7 is skipped
            ' as the heading, and rows 8 and 9 fill flush time and duration. In bi-level mode,
            ' Cool_Min_Level is never written from the grid for these versions.
            Me.m_structCoolPad.Cool_Temp_Hyst = Me.DiffToTransmit(dg_table.Cell(0, 1))
            Me.m_structCoolPad.Cool_Hum_Hyst = dg_table.Cell(1, 1)
            Me.m_structCoolPad.Cool_PadDiff = Me.DiffToTransmit(dg_table.Cell(2, 1))
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(0) = dg_table.Cell(3, 1)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(1) = dg_table.Cell(4, 1)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(2) = dg_table.Cell(5, 1)
            CType(Me.m_structCoolPad, Sys_CoolPad_Struct_Ver2).Cool_Min_Level_Pad(3) = dg_table.Cell(6, 1)


            Me.m_structCoolPad.Cool_Flush_Time = Utilities.FromTimeToNum(dg_table.Cell(8, 1))
            Me.m_structCoolPad.Cool_Flush_Duration = dg_table.Cell(9, 1)
        Else
            Me.m_structCoolPad.Cool_Hum_Hyst = dg_table.Cell(0, 1)
            Me.m_structCoolPad.Cool_Flush_Time = Utilities.FromTimeToNum(dg_table.Cell(1, 1))
            Me.m_structCoolPad.Cool_Flush_Duration = dg_table.Cell(2, 1)
        End If
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Passes the edited cell's row and column to the validator for the current version, with
        ' the same split between version 1 and all others.
        Select Case Me.Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
                ValueValidationVer2(row_num, col_num, dg_table)
        End Select
    End Sub

End Class
