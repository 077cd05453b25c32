' Edits a single wind calibration value and shows it beside the current wind direction read from a
' related WeatherOut object, for table version 1. InitializeTable must run first to pick up that
' object, because UpdateDataGridVer1 reads its WindDirection when filling the grid. The value
' moves from conv_buf into wind_calib and then into the grid's single row. After the range check,
' UpdateStruct writes it back into wind_calib.
Imports DalnoMex.Utilities

Public Class WindDirCalibration
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' This one Short is the whole payload that CopyDataVer1 converts for this table.
    ''' </summary>
    Private wind_calib As Short
    Private m_objWeatherOut As WeatherOut

    Public Sub New()
        m_intTableCommandID = 26
        _ShowColumnsHeader = True
        m_strTableName = "Menu_7_5P"
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name. If several are WeatherOut the last one
        ' wins, and if none is, m_objWeatherOut stays Nothing, which UpdateDataGridVer1 cannot
        ' handle.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "WeatherOut"
                    m_objWeatherOut = CType(_RelatedObjects(i), WeatherOut)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim strID As Integer = 1
        ElementConverter(conv_buf, wind_calib, data_direction, strID, isBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else
                Exit Select
        End Select
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Set the column headers.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Service_Wind_Head0")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Service_Wind_Head1")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 3
                m_intTableTotalRows = 1
            Case Else
                Exit Select
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("PPE_Service_Wind")
        dg_table(0, 1) = wind_calib

        ' A WindDirection of -1 is shown as dashes, and any other value is shown as it is.
        If m_objWeatherOut.WindDirection = -1 Then
            dg_table(0, 2) = "- - -"
        Else
            dg_table(0, 2) = m_objWeatherOut.WindDirection
        End If
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Only column 1 is written back, because columns 0 and 2 exist only for display.
        wind_calib = dg_table(0, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim Min_val As Object = 0
        Dim Max_val As Object = 0
        Dim strTemp As Object

        strTemp = dg_table(row_num, col_num)

        'wind
        If strTemp.ToString = "" Or Not IsNumeric(strTemp) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            ' For example, -90 lies within -360..360 and is stored in help_array as the new
            ' fallback. The value 400 shows the range message, and the cell reverts to the
            ' previous accepted value.
            Min_val = -360
            Max_val = 360
            If Not CheckMinMaxValue(strTemp, Min_val, Max_val) Then
                ShowMinMaxMsg(Language("PPE_Message3"), Min_val, Max_val)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            Else
                help_array(row_num, col_num) = strTemp
            End If
        End If
    End Sub
End Class
