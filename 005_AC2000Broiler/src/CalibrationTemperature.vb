' Read-only calibration tables that move Shorts between conv_buf and an array, then list them one
' per grid row. CopyData converts each element in index order from byte 1, passing one Offset
' variable for all of them. SetRowsAndColsNum sizes the grid from the array length.
' ConvertDataFromStructureToDataTable then writes the row number and value and finishes with
' UpdateHelpArray. CalibrationCO2 reuses the humidity code with a one-element array.
Imports DalnoMex

''' <summary>
''' Calibration offsets of the temperature sensors, one Short a sensor. Entry 0 is the general
''' offset and entries 1 to 6 belong to sensors 1 to 6, which TestTemperature adds to each sensor's
''' reading. The grid shows the six sensors, read-only like the other calibration tables.
''' </summary>
Public Class CalibrationTemperature
    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' Calib stays Nothing until init runs, so the constructor must call init before CopyData or
    ''' SetRowsAndColsNum read its Length.
    ''' </summary>
    Public Structure Calib_Temp_Struct
        Dim Calib() As Short
        Sub init(ByVal Count As Integer)
            ReDim Calib(Count - 1)
        End Sub
    End Structure

    Public Calib_Struct As Calib_Temp_Struct

    Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.Calibration_Temperature
        ' Seven entries: the general offset at index 0 and sensors 1 to 6, converted in that
        ' order.
        Calib_Struct.init(7)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim Offset As Integer = 1
        For i As Integer = 0 To Calib_Struct.Calib.Length - 1
            Utilities.ElementConverter(conv_buf, Calib_Struct.Calib(i), data_direction, Offset, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            ' With two columns the keys read are Ac2_TempTest_Col0 and Ac2_TempTest_Col1.
            dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Language.Item("Ac2_TempTest_Col" & i))
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' One row fewer than entries (7 - 1 = 6), since entry 0 is not shown.
        m_intTableTotalRows = Calib_Struct.Calib.Length - 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table(row, 0) = (row + 1).ToString
            ' Row r shows entry r + 1: row 0 is labelled 1 and shows sensor 1.
            dg_table(row, 1) = Calib_Struct.Calib(row + 1)
        Next
        UpdateHelpArray(dg_table)
    End Sub

End Class

''' <summary>
''' Calibration offset of the humidity sensors (inside and outside), one Short each, read-only.
''' </summary>
Public Class CalibrationHumidity
    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' Two entries, one per grid row; CalibrationCO2 replaces the array with a single entry.
    ''' </summary>
    Public Calib() As Short = New Short(1) {}

    Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.Calibration_Humidity
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim Offset As Integer = 1
        For i As Integer = 0 To Calib.Length - 1
            Utilities.ElementConverter(conv_buf, Calib(i), data_direction, Offset, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("Humidity"))
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Unlike the temperature table, every entry is shown: 2 rows, or 1 for CO2, because the
        ' CO2 constructor has already swapped the array.
        m_intTableTotalRows = Calib.Length
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table(row, 0) = (row + 1).ToString
            ' Row r shows entry r, so there is no offset of one here.
            dg_table(row, 1) = Calib(row)
        Next
        UpdateHelpArray(dg_table)
    End Sub

End Class

''' <summary>
''' Calibration offset of the CO2 sensor, one Short, read-only.
''' </summary>
Public Class CalibrationCO2
    Inherits CalibrationHumidity

    Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.Calibration_CO2
        ' Replaced after the base constructor, so the inherited CopyData and SetRowsAndColsNum
        ' work on one element.
        Calib = New Short(0) {}
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' The base sets alignment, the blank first header and read-only; only the second header is
        ' then changed.
        MyBase.PrepareGridForDisplay(dg_display)
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("CO2"))
        Return True
    End Function

End Class
