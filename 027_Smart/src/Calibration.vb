''' <summary>
''' Holds a controller calibration record and shows it as a read-only grid of seven sensors. The
''' constructor sizes the record's arrays. CopyData moves every field through conv_buf in a fixed
''' order, starting at byte 1. ConvertDataFromStructureToDataTable turns the raw numbers into
''' display text. Row names come from a list that InitializeTable builds and that
''' DisplayDataGridVer1 writes into column 0, so InitializeTable has to run before the grid is
''' prepared. Column 1 carries the scaled sensor values and column 2 the S factors, with dashes on
''' the pulse and wind rows.
''' </summary>
Public Class Calibration
    Inherits cSmartTable

    ''' <summary>
    ''' Raw calibration values as they travel in the buffer. Its three arrays stay Nothing until
    ''' initialize runs, and CopyData indexes them directly, so the constructor call must come
    ''' first.
    ''' </summary>
    Private m_structCalibration As structCalibration
    ''' <summary>
    ''' One name per grid row, in the row order that ConvertDataFromStructureToDataTable uses:
    ''' temperatures 0 to 2, humidity 3, water and feed pulses 4 and 5, wind direction 6.
    ''' </summary>
    Private m_listStrCalibrationSensors As New List(Of String)
    Private m_dgt As DalnoMex.datagridTable

    Public Sub New()
        m_structCalibration.initialize()
        m_intTableCommandID = DalnoMex.Command.SmartCal
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Row 2 takes the outside temperature label only when sensor 3 is configured with that
        ' function; otherwise it keeps the plain third-sensor label.
        Dim strSensor3Name As String = Language("SM_TempSensor3")
        If m_enumTemperatureSensor3Function = TemperatureSensor3Function.AsOutTemperatureSensor Then
            strSensor3Name = Language("SM_OutTemp")
        End If


        m_listStrCalibrationSensors.AddRange(New String() {Language("SM_TempSensor1"), Language("SM_TempSensor2"), strSensor3Name, Language("SM_Humidity"), Language("SM_WaterPulse"), Language("SM_FeedPulse"), Language("SM_WindDirection")})
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' The same off variable goes to every call with no increment here, so the call order below
        ' is the buffer layout, and moving or adding a call shifts every later field. Each call
        ' reads or writes according to data_direction.
        Dim off As Integer = 1
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.Wind_Dir, data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.Hum, data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.Temp_Sensor(0), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.Temp_Sensor(1), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.Temp_Sensor(2), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.D_Factor(0), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.D_Factor(1), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.S_Factor(0), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.S_Factor(1), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.S_Factor(2), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.S_Factor(3), data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.CurtainOpen1, data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.CurtainClose1, data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.CurtainOpen2, data_direction, off, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structCalibration.CurtainClose2, data_direction, off, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Only version 1 gets headers, alignment and row names; other versions report success and
        ' leave the grid as it is.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return True
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("SM_Calib_Caption0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("SM_Calib_Caption1").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("SM_Calib_Caption2").ToString
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        ' The loop relies on the 7 rows set by SetRowsAndColsNum, so the name list must hold at
        ' least that many entries or the index throws ArgumentOutOfRangeException.
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_display(i, 0) = m_listStrCalibrationSensors(i)
        Next
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 7
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' Temperatures are stored in hundredths, and VB's / operator yields a Double: raw 2350
        ' becomes 23.5 before TempToView and the one-decimal format. A raw 10000, exactly 100.0,
        ' marks the sensor as not defined.
        If m_structCalibration.Temp_Sensor(0) / 100 = 100 Then
            dg_table.AddData(Language("SM_NOT_DEFINE"), 0, 1)
        Else : dg_table.AddData(String.Format("{0:0.0}", TempToView(m_structCalibration.Temp_Sensor(0) / 100, True)), 0, 1)
        End If

        If m_structCalibration.Temp_Sensor(1) / 100 = 100 Then
            dg_table.AddData(Language("SM_NOT_DEFINE"), 1, 1)
        Else : dg_table.AddData(String.Format("{0:0.0}", TempToView(m_structCalibration.Temp_Sensor(1) / 100, True)), 1, 1)
        End If

        If m_structCalibration.Temp_Sensor(2) / 100 = 100 Then
            dg_table.AddData(Language("SM_NOT_DEFINE"), 2, 1)
        Else : dg_table.AddData(String.Format("{0:0.0}", TempToView(m_structCalibration.Temp_Sensor(2) / 100, True)), 2, 1)
        End If

        ' Humidity uses -10 as its not-defined marker; other values are tenths shown with no
        ' decimals, so raw 652 becomes 65.2 and displays as "65".
        If m_structCalibration.Hum = -10 Then
            dg_table.AddData(Language("SM_NOT_DEFINE"), 3, 1)
        Else : dg_table.AddData(String.Format("{0:0}", m_structCalibration.Hum / 10), 3, 1)
        End If

        ' D factors are shown unscaled with one decimal, so 12.34 displays as "12.3".
        dg_table.AddData(String.Format("{0:0.0}", m_structCalibration.D_Factor(0)), 4, 1)
        dg_table.AddData(String.Format("{0:0.0}", m_structCalibration.D_Factor(1)), 5, 1)
        ' Wind direction is in hundredths and is added as an unformatted Double: raw 18050 gives
        ' 180.5.
        dg_table.AddData((CType(m_structCalibration.Wind_Dir / 100, Double)), 6, 1)

        ' S factors 0 to 2 go through TempToView with False, unlike the True used for column 1;
        ' S_Factor(3), on the humidity row, is shown unconverted.
        dg_table.AddData(TempToView(m_structCalibration.S_Factor(0), False), 0, 2)
        dg_table.AddData(TempToView(m_structCalibration.S_Factor(1), False), 1, 2)
        dg_table.AddData(TempToView(m_structCalibration.S_Factor(2), False), 2, 2)
        dg_table.AddData(m_structCalibration.S_Factor(3), 3, 2)
        ' Chr(45) is the hyphen, so rows 4 to 6 show "---" because they have no S factor.
        dg_table.AddData(Chr(45) & Chr(45) & Chr(45), 4, 2)
        dg_table.AddData(Chr(45) & Chr(45) & Chr(45), 5, 2)
        dg_table.AddData(Chr(45) & Chr(45) & Chr(45), 6, 2)

    End Sub

    ''' <summary>
    ''' The field order matches CopyData's order. The four curtain values are transferred but never
    ''' placed in the grid.
    ''' </summary>
    Public Structure structCalibration
        Dim Wind_Dir As Integer
        Dim Hum As Short
        Dim Temp_Sensor() As Short
        Dim D_Factor() As Single
        Dim S_Factor() As Single
        Dim CurtainOpen1 As Short
        Dim CurtainClose1 As Short
        Dim CurtainOpen2 As Short
        Dim CurtainClose2 As Short

        Public Sub initialize()
            ' ReDim n gives indexes 0 to n, so the arrays hold 3, 2 and 4 elements.
            ReDim Temp_Sensor(2)
            ReDim D_Factor(1)
            ReDim S_Factor(3)
        End Sub
    End Structure

End Class
