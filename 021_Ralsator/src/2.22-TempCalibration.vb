' Temperature calibration factors are moved between the communication buffer conv_buf, in-memory
' arrays and a three-column grid of sensor number, temperature and factor. CopyData fills or
' serializes the arrays. ConvertDataFromStructureToDataTable fills the grid and snapshots it with
' UpdateHelpArray, ValueValidation checks each edit against that snapshot, and UpdateStruct writes
' edited factors back for the next CopyData. TempCalibrationVersion6 keeps nine Single factors
' scaled by 100, while TempCalibrationVersion3 reuses its grid logic but keeps Int16 factors
' scaled by 1000, nine per analog input card. A raw temperature of 10000 marks a sensor as absent:
' its row shows the n/a text and its factor cell is locked.
Imports DalnoMex
Imports SolnoLio
Imports SolnoLio.VelvonoUtilities
Imports ZalviNo.General
Imports System.Runtime.InteropServices
Imports System.Linq

''' <summary>
''' Per-card storage for the version 3 layout: calibration factors and measured temperatures for up
''' to two analog input cards, filled by TempCalibrationVersion3.CopyDataVer3.
''' </summary>
Public Structure Temp_Calibration
    Dim card_1_temprature_calibration() As Int16
    Dim card_2_temprature_calibration() As Int16
    Dim card_1_temprature_value() As Int16
    Dim card_2_temprature_value() As Int16
    ''' <summary>
    ''' ReDim takes an upper bound, so each array gets nof_sensors + 1 elements and loses any
    ''' earlier contents; TempCalibrationVersion3 passes 8 to get nine slots per card.
    ''' </summary>
    Public Sub init(ByVal nof_sensors As Integer)

        ReDim card_1_temprature_calibration(nof_sensors)
        ReDim card_2_temprature_calibration(nof_sensors)
        ReDim card_1_temprature_value(nof_sensors)
        ReDim card_2_temprature_value(nof_sensors)

    End Sub
End Structure
''' <summary>
''' Table 2.22 Temperature Calibration Factors
''' </summary>
Public Class TempCalibrationVersion6

    Inherits cPlatinumTable
    ''' <summary>
    ''' Sensor count, nine by default; TempCalibrationVersion3 raises it to 18 for two cards, and
    ''' SetRowsAndColsNum uses it as the grid row count.
    ''' </summary>
    Protected ARRAY_SIZE As Int16 = 9
    ''' <summary>
    ''' Version 6 factors, each held as the displayed factor times 100; sized once from the initial
    ''' ARRAY_SIZE, so it stays at nine elements if ARRAY_SIZE later grows.
    ''' </summary>
    Protected temp_calib(ARRAY_SIZE - 1) As Single
    Protected temp_calibration_data_struct As Temp_Calibration
    ''' <summary>
    ''' These lists hold the per-card Int16 arrays of temp_calibration_data_struct, card 1 first;
    ''' arrays are reference types, so writes made through the lists land in the same arrays that
    ''' CopyData serializes.
    ''' </summary>
    Protected _factorsData As New List(Of Object)
    Protected _tempratureData As New List(Of Object)

    Public Sub New()

        m_intTableCommandID = 15
        _ShowColumnsHeader = True


    End Sub

#Region "2.22  Version 6"

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        CopyDataVer6(data_direction)

    End Sub

    ''' <summary>
    ''' Converts the nine factors in order starting at buffer position 1; byte_index is not advanced
    ''' in this loop, so each element landing after the previous one depends on ElementConverterA
    ''' moving it.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)

        Dim byte_index As Integer
        Dim counter As Integer

        byte_index = 1

        For counter = 0 To ARRAY_SIZE - 1

            Utilities.ElementConverterA(conv_buf, temp_calib(counter), data_direction, byte_index)

        Next counter

    End Sub

    ''' <summary>
    ''' The whole grid is locked first, and DisplayDataGridVer6 then reopens individual factor
    ''' cells.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.ReadOnly = True
        Return DisplayDataGridVer6(dg_display)


    End Function


    ''' <summary>
    ''' Only the factor column can be edited; temperature and factor are shown with one decimal.
    ''' </summary>
    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Dim col As Integer
        Dim row As Integer


        For col = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
        Next col

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("PP_Sensor"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_Temperature"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("PP_Factor"))
        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        ' Each factor cell is reopened unless the sensor's raw temperature is the 10000 marker, in
        ' which case it stays locked and is greyed.
        For row = 0 To ARRAY_SIZE - 1
            dg_display.TheDataGrid.Rows.Item(row).Cells.Item(2).ReadOnly = False
            If m_intArrayTemperatureSensors(row) = 10000 Then
                dg_display.TheDataGrid.Rows.Item(row).Cells.Item(2).ReadOnly = True
                dg_display.TheDataGrid.Rows.Item(row).Cells.Item(2).Style.BackColor = Color.LightGray
            End If
        Next row

        ' Non-numeric factor cells, such as the n/a text from UpdateDataGridVer6, are shown as
        ' dashes.
        For row = 0 To m_intTableTotalRows - 1
            If IsNumeric(dg_display.Item(row, 2)) = False Then
                dg_display.Item(row, 2) = "-----"
            End If
        Next row

        Return True

    End Function


    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 3
        m_intTableTotalRows = ARRAY_SIZE

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        UpdateDataGridVer6(dg_table)


    End Sub


    ''' <summary>
    ''' Column 0 gets the 1-based sensor number; temperature and factor are raw values divided by
    ''' 100, so 2350 becomes 23.5 before TempToView converts it for display.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)

        Dim row As Integer

        For row = 0 To m_intTableTotalRows - 1

            dg_table.AddData(row + 1, row, 0)  ' index

            If m_intArrayTemperatureSensors(row) = 10000 Then

                dg_table.AddData(Language.Item("PP_na"), row, 1) 'Temperature Value 
                dg_table.AddData(Language.Item("PP_na"), row, 2) 'Factor

            Else

                dg_table.AddData(TempToView(m_intArrayTemperatureSensors(row) / 100), row, 1) 'Temperature Value - section 4.3.9 CR 442 +CR376

                dg_table.AddData(DiffToView(temp_calib(row) / 100), row, 2) 'Factor

            End If

        Next

        ' Snapshots the filled grid into help_array, which ValueValidationVer6 treats as the last
        ' accepted value of each cell.
        UpdateHelpArray(dg_table)

    End Sub


    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Only version 6 writes edits back; for other versions temp_calib is left unchanged.
        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If

    End Sub

    ''' <summary>
    ''' Reverses the display scaling: a factor entered as 1.5 is stored as DiffToTransmit(1.5) times
    ''' 100. Rows whose factor cell is not numeric, such as absent sensors, keep their previous
    ''' value.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Dim row As Integer

        For row = 0 To ARRAY_SIZE - 1
            If IsNumeric(dg_table.Item(row, 2)) Then
                temp_calib(row) = DiffToTransmit(CSng(dg_table.Item(row, 2))) * 100
            End If
        Next row

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        ' Only versions 6 and 7 are checked; other versions skip validation here.
        If Table_Version = 6 Or Table_Version = 7 Then
            ValueValidationVer6(row_num, col_num, dg_table)

        End If
    End Sub
    Private Sub ValueValidationVer6(ByVal row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_value As Object
        new_value = dg_table.Item(row_num, col_num)

        ' Input that fails the minus-sign check or is not numeric is replaced by the previous
        ' value from help_array.
        If Utilities.CheckMinus(new_value) = False Or IsNumeric(new_value) = False Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' A 5 degree difference in the non-Fahrenheit unit equals 9 degrees Fahrenheit, so
            ' both branches allow the same physical range.
            If temp_unit = TempUnits.F Then
                max_value = 9
                min_value = -9
            Else
                max_value = 5
                min_value = -5
            End If

            If Utilities.CheckMinMaxValue(new_value, min_value, max_value) Then
                ' An accepted change shifts the temperature in the column to the left by the
                ' amount the factor moved. For example, temperature 23.5 with previous factor 1.0
                ' and new factor 2.5 becomes 25.0. Updating help_array makes the next edit count
                ' from the new factor.
                dg_table.Item(row_num, col_num - 1) = Val(dg_table.Item(row_num, col_num - 1)) + (Val(new_value) - help_array(row_num, col_num))
                help_array(row_num, col_num) = new_value
            Else
                ' Out-of-range input shows the allowed range and restores the previous value.
                Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), min_value, max_value)
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            End If
        End If

    End Sub

#End Region

End Class

#Region "2.22 Table Version 3"
''' <summary>
''' Keeps the base class's fields, display and validation, but stores Int16 factors per card, with
''' nine sensors per card read from a fixed buffer layout.
''' </summary>
Public Class TempCalibrationVersion3

    Inherits TempCalibrationVersion6


    Public Sub New()

        m_intTableCommandID = 19

    End Sub
    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The per-card arrays are sized while ARRAY_SIZE is still 9, before it grows to 18 for two
        ' cards. Each card therefore keeps nine slots, while the inherited row count covers both
        ' cards.
        temp_calibration_data_struct.init(ARRAY_SIZE - 1)
        If _NofAnalogInputCards = 2 Then
            ARRAY_SIZE += CShort(9)

        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        CopyDataVer3(data_direction)

    End Sub

    ''' <summary>
    ''' Buffer layout from position 1 is nine card 1 factors, nine card 2 factors, nine card 1
    ''' temperatures, then nine card 2 temperatures when a second card is fitted. With one card, the
    ''' card 2 factor block is skipped instead of read: 18 bytes is nine Int16 values.
    ''' </summary>
    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)

        Dim byte_index As Integer
        Dim counter As Integer
        Dim temp_Loop As Integer

        byte_index = 1
        ' The lists are rebuilt on each call so they hold one array per fitted card, in the order
        ' the grid rows use.
        _factorsData.Clear()
        _tempratureData.Clear()

        If _NofAnalogInputCards = 2 Then
            ' Sensors per card: 18 / 2 = 9 with two cards, 9 with one.
            temp_Loop = CInt(ARRAY_SIZE / 2)
        Else
            temp_Loop = ARRAY_SIZE
        End If



        For counter = 0 To temp_Loop - 1

            Utilities.ElementConverterA(conv_buf, temp_calibration_data_struct.card_1_temprature_calibration(counter), data_direction, byte_index)

        Next counter
        _factorsData.Add(temp_calibration_data_struct.card_1_temprature_calibration)

        If _NofAnalogInputCards = 2 Then
            For counter = 0 To temp_Loop - 1
                Utilities.ElementConverterA(conv_buf, temp_calibration_data_struct.card_2_temprature_calibration(counter), data_direction, byte_index)
            Next counter
            _factorsData.Add(temp_calibration_data_struct.card_2_temprature_calibration)
        Else
            byte_index += 18
        End If

        For counter = 0 To temp_Loop - 1
            Utilities.ElementConverterA(conv_buf, temp_calibration_data_struct.card_1_temprature_value(counter), data_direction, byte_index)
        Next counter
        _tempratureData.Add(temp_calibration_data_struct.card_1_temprature_value)

        If _NofAnalogInputCards = 2 Then
            For counter = 0 To temp_Loop - 1
                Utilities.ElementConverterA(conv_buf, temp_calibration_data_struct.card_2_temprature_value(counter), data_direction, byte_index)
            Next counter
            _tempratureData.Add(temp_calibration_data_struct.card_2_temprature_value)
        End If

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.ReadOnly = True
        Return DisplayDataGridVer3(dg_display)
    End Function

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        UpdateStructVer3(dg_table)

    End Sub

    ''' <summary>
    ''' Grid rows map to cards in list order through row_1, with rows 0 to 8 for card 1 and 9 to 17
    ''' for card 2. For version 67 the factor goes through DiffToTransmit; otherwise it is halved in
    ''' Fahrenheit. The result is stored times 1000, so 1.8 in Fahrenheit becomes 0.9 and then 900.
    ''' CShort rounds to the nearest integer and throws OverflowException above 32.767 after
    ''' conversion.
    ''' </summary>
    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable)

        Dim row As Integer
        Dim col As Integer
        Dim row_1 As Integer = 0
        Dim Factor As Single
        Dim factors() As Int16

        For col = 0 To _factorsData.Count - 1
            ' This array is the same instance held in temp_calibration_data_struct, so writing to
            ' it changes the data CopyData sends.
            factors = DirectCast(_factorsData(col), Int16())
            For row = 0 To 8
                If IsNumeric(dg_table.Item(row_1, 2)) Then
                    Factor = CSng(dg_table.Item(row_1, 2))
                    If m_enumTableVersion = 67 Then
                        Factor = DiffToTransmit(Factor)
                    ElseIf temp_unit = TempUnits.F Then
                        Factor /= 2
                    End If
                    factors(row) = CShort(Factor * 1000)
                End If
                row_1 += 1
            Next row
        Next col

    End Sub

    ''' <summary>
    ''' Formats the grid like the version 6 display, but the lock test reads each card's temperature
    ''' array. The rows per card are total rows divided by the card count, for example 18 / 2 = 9.
    ''' </summary>
    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        Dim col As Integer
        Dim row As Integer
        Dim row_1 As Integer
        Dim temp_card_num As Short = 1

        If _NofAnalogInputCards = 2 Then
            temp_card_num += CShort(1)
        End If


        For col = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
        Next col

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("PP_Sensor"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_Temperature"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("PP_Factor"))
        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        row_1 = 0
        For col = 0 To _tempratureData.Count - 1
            For row = 0 To CInt(m_intTableTotalRows / CDbl(temp_card_num) - 1)
                dg_display.TheDataGrid.Rows.Item(row_1).Cells.Item(2).ReadOnly = False

                ' List entries are Object, so this indexing is late-bound; the 10000 marker locks
                ' and greys that sensor's factor cell.
                If _tempratureData(col)(row) = 10000 Then
                    dg_display.TheDataGrid.Rows.Item(row_1).Cells.Item(2).ReadOnly = True
                    dg_display.TheDataGrid.Rows.Item(row_1).Cells.Item(2).Style.BackColor = Color.LightGray
                End If
                row_1 += 1
            Next
        Next col

        For row = 0 To m_intTableTotalRows - 1
            If IsNumeric(dg_display.Item(row, 2)) = False Then
                dg_display.Item(row, 2) = "-----"
            End If
        Next row

        Return True

    End Function
    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Version 67 converts factors through DiffToView; every other version uses the Fahrenheit
        ' doubling in UpdateDataGridVer3.
        If m_enumTableVersion = 67 Then

            UpdateDataGridVer43(dg_table)
        Else
            UpdateDataGridVer3(dg_table)
        End If



    End Sub

    ''' <summary>
    ''' Fills nine rows per fitted card, numbered consecutively across cards. Factors are divided by
    ''' 1000 and doubled in Fahrenheit, mirroring the halving in UpdateStructVer3, so 900 shows as
    ''' 0.9, or 1.8 in Fahrenheit.
    ''' </summary>
    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)

        Dim row As Integer
        Dim col As Integer
        Dim row_1 As Integer

        Dim Factor As Single
        Dim arr_size = 9
        Try


            row_1 = 0
            For col = 0 To _tempratureData.Count - 1
                For row = 0 To arr_size - 1

                    dg_table.AddData(row_1 + 1, row_1, 0)  ' index

                    If _tempratureData(col)(row) = 10000 Then
                        dg_table.AddData(Language.Item("PP_na"), row_1, 1) 'Temperature Value 
                        dg_table.AddData(Language.Item("PP_na"), row_1, 2) 'Factor

                    Else
                        dg_table.AddData(TempToView(_tempratureData(col)(row) / 100), row_1, 1) 'Temperature Value - section 4.3.9 CR 442 +CR376

                        Factor = _factorsData(col)(row) / 1000
                        If temp_unit = TempUnits.F Then
                            Factor *= 2
                        End If
                        dg_table.AddData(Factor, row_1, 2) 'Factor

                    End If
                    row_1 += 1


                Next

            Next col



        Catch ex As Exception
            ' The error is logged, and the help array is still refreshed from whatever rows were
            ' filled.
            Utilities.WriteErrorToFile("2.23-Service-TempCalibration", "UpdateDataGridVer3", m_intControllerID, m_intTableCommandID, ex.ToString)

        End Try
        UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Works like UpdateDataGridVer3, except the factor divided by 1000 is passed through
    ''' DiffToView and has no Fahrenheit doubling.
    ''' </summary>
    Private Sub UpdateDataGridVer43(ByRef dg_table As datagridTable)

        Dim row As Integer
        Dim col As Integer
        Dim row_1 As Integer

        Dim Factor As Single
        Dim arr_size = 9
        Try


            row_1 = 0
            For col = 0 To _tempratureData.Count - 1
                For row = 0 To arr_size - 1

                    dg_table.AddData(row_1 + 1, row_1, 0)  ' index

                    If _tempratureData(col)(row) = 10000 Then
                        dg_table.AddData(Language.Item("PP_na"), row_1, 1) 'Temperature Value 
                        dg_table.AddData(Language.Item("PP_na"), row_1, 2) 'Factor

                    Else
                        dg_table.AddData(TempToView(_tempratureData(col)(row) / 100), row_1, 1) 'Temperature Value - section 4.3.9 CR 442 +CR376

                        Factor = DiffToView(_factorsData(col)(row) / 1000)

                        dg_table.AddData(Factor, row_1, 2) 'Factor

                    End If
                    row_1 += 1


                Next

            Next col



        Catch ex As Exception
            Utilities.WriteErrorToFile("2.23-Service-TempCalibration", "UpdateDataGridVer3", m_intControllerID, m_intTableCommandID, ex.ToString)

        End Try
        UpdateHelpArray(dg_table)
    End Sub

End Class
#End Region
