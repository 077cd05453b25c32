' Shows and edits 13 temperature calibration values, one per sensor row, beside the live reading
' taken from MainScreen. CopyData moves them to and from conv_buf as Singles kept at 100 times
' their shown value. UpdateDataGridVer5 fills a three-column table of row number, shown
' temperature and calibration, then snapshots it with UpdateHelpArray. ValueValidationVer5 limits
' each edit to -5 to 5 and shifts the shown temperature by the change; UpdateStructVer5 writes the
' values back multiplied by 100. Only table version 5 does any work.
Imports System.Runtime.InteropServices
Imports System.Linq
Imports DalnoMex

Public Class TempCalibration
    Inherits SolnoLio.cTable

    Private Const ARRAY_SIZE As Int16 = 13
    ''' <summary>
    ''' One Single per sensor row, held at 100 times the shown value: 150 shows as 1.5.
    ''' </summary>
    Private temp_calib(ARRAY_SIZE - 1) As Single
    ''' <summary>
    ''' Source of TempSensor readings. Only InitializeTable sets it, and the display and
    ''' table-filling code use it without a null check.
    ''' </summary>
    Private m_objMainScreen As MainScreen

    '------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        m_intTableCommandID = 17
        _ShowColumnsHeader = True
        m_strTableName = "Menu_7_1P"

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name; without a MainScreen the field stays
        ' Nothing.
        For item = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(item).GetType().Name
                Case "MainScreen"
                    m_objMainScreen = _RelatedObjects(item)
            End Select
        Next item
    End Sub 'InitialseTable

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If table_version = 5 Then
            CopyDataVer5(data_direction)
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim i As Integer = 1

        ' Convert the temperature calibrations and store them in the structure.
        For index As Integer = 0 To temp_calib.Length - 1
            ' Each of the 13 values is converted in index order through one buffer position that
            ' starts at 1.
            Utilities.ElementConverter(conv_buf, temp_calib(index), data_direction, i, Me.IsBigEndian)
        Next index

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For any other version no Return runs, so the function yields False.
        If table_version = 5 Then
            Return DisplayDataGridVer5(dg_display)
        Else

        End If
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        For i = 0 To Me.TableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next i

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Servic_Temp_Calib0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Servic_Temp_Calib1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Servic_Temp_Calib2")

        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"

        ' Set the first 2 columns to read only.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        'for each row , according to the temp sensor   
        For i = 0 To 12
            If (m_objMainScreen.TempSensor(i) = 10000) Then
                'Mark the row as RO
                dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True
                ' Mark in light gray
                dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
            End If
        Next

        For i = 0 To Me.TableTotalRows - 1
            ' Any non-numeric calibration cell is shown as dashes.
            If IsNumeric(dg_display.Item(i, 2)) = False Then
                dg_display.Item(i, 2) = "-----"
            End If
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()
        If table_version = 5 Then
            ' Set teh number of columns and rows host will send.
            m_intTableTotalColumns = 3
            m_intTableTotalRows = ARRAY_SIZE
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If table_version = 5 Then
            UpdateDataGridVer5(dg_table)
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
        Dim index As Integer

        For index = 0 To Me.TableTotalRows - 1
            ' Column 0 holds the 1-based row number.
            dg_table.AddData(index + 1, index, 0)

            'Show devices with no Temp sensor
            If (m_objMainScreen.TempSensor(index) = 10000) Then
                dg_table.AddData(Language("PP_na"), index, 1)
                dg_table.AddData(Language("PP_na"), index, 2)
            Else

                ' Sensor readings are in hundredths: 2345 is passed to TempToView as 23.45.
                dg_table.AddData(TempToView(m_objMainScreen.TempSensor(index) / 100, False), index, 1)
                dg_table.AddData(temp_calib(index) / 100, index, 2)
            End If
        Next index

        ' This runs after every cell is filled, so help_array holds the values ValueValidationVer5
        ' falls back to and measures changes from.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                                        Optional ByRef AbortTransmit As Boolean = False)

        If table_version = 5 Then
            UpdateStructVer5(dg_table, dg_display)
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Private Sub UpdateStructVer5(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim row As Integer

        For row = 0 To ARRAY_SIZE - 1
            ' Non-numeric cells keep their earlier stored value. 1.5 is stored as 150, the reverse
            ' of the division by 100 in UpdateDataGridVer5.
            If IsNumeric(dg_table.Data(row, 2)) Then
                temp_calib(row) = CSng(dg_table.Data(row, 2)) * 100
            End If
        Next
    End Sub

    '------------------------------------------------------------------------
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If table_version = 5 Then
            ValueValidationVer5(row_num, col_num, dg_table)
        Else

        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim new_value As Object

        new_value = dg_table(row_num, col_num)

        ' Input that fails Utilities.CheckMinus or is not numeric is replaced by the cell's last
        ' accepted value from help_array.
        If Utilities.CheckMinus(new_value) = False Or Not (IsNumeric(new_value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else

            max = 5
            min = -5

            ' An accepted value moves the temperature in the column to its left by the change in
            ' calibration: a shown 23.0 with previous 0.5 and new 1.5 becomes 24.0. help_array
            ' then records 1.5, so the next edit is measured from it.
            If (Utilities.CheckMinMaxValue(new_value, min, max)) Then
                dg_table.Data(row_num, (col_num - 1)) = Val(dg_table.Data(row_num, (col_num - 1))) + (Val(new_value) - help_array(row_num, col_num))

                help_array(row_num, col_num) = new_value

            Else
                ' Out-of-range input shows the -5 to 5 limits and restores the last accepted
                ' value.
                Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min, max)

                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If

        End If
    End Sub
End Class
