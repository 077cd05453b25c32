' Holds a read-only snapshot of the egg room: room temperature, humidity, and five devices, each
' with an on temperature, an off temperature and a status. CopyData moves the shared m_structHK to
' or from conv_buf in a fixed field order. ConvertDataFromStructureToDataTable then shows
' temperature and humidity in a one-row upper grid and rebuilds a separate DataTable listing the
' devices for the lower grid. That table is pushed through m_objUpdateLowerGridMethod and exposed
' through DownGridProperties.
Imports DalnoMex

Public Class HK_EggRoom
    Inherits SolnoLio.cPlatinumTable

    Private Structure EggRommDevice

        Dim OnTemperature As Short
        Dim OffTemperature As Short
        Dim Status As Short

    End Structure

    Private Structure HK_EggRoomStruct

        Dim Temperature As Short
        Dim Humidity As Short

        Dim EggRommDevices() As EggRommDevice

        ''' <summary>
        ''' ReDim takes an upper bound, so New(4) creates five devices, indexed 0 to 4. CopyData and
        ''' the device rows in UpdateDownGrid both rely on exactly these five indices.
        ''' </summary>
        Public Sub New(ByVal TotalDevices As Byte)

            ReDim EggRommDevices(TotalDevices)

        End Sub

    End Structure

    ''' <summary>
    ''' Shared by all methods: CopyData fills it, and the grid-building methods only read it.
    ''' </summary>
    Dim m_structHK As HK_EggRoomStruct
    Dim m_objDownGridProperties As New DalnoMex.GridProperties

    Public Sub New()

        m_intTableCommandID = 168
        m_boolShowDownGrid = True

        m_objDtForDownGrid = New DataTable

        ' The device array has to exist before the size is measured and before CopyData indexes
        ' into it.
        m_structHK = New HK_EggRoomStruct(4)

        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

    End Sub

    ''' <summary>
    ''' The counts and data are recomputed on every read, so they always reflect the table as last
    ''' rebuilt by UpdateDownGrid.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As DalnoMex.GridProperties
        Get

            m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            m_objDownGridProperties.Data = m_objDtForDownGrid

            m_objDownGridProperties.IsReadOnly = True

            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.ShowCaption = False


            Return m_objDownGridProperties

        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Each field below is converted as a single element of the group size.
        Dim GroupParamSize As Integer = 1

        ' This call order defines the buffer layout, and the same order serves both directions.
        ' The layout is temperature and humidity, then on, off and status for each device 0 to 4:
        ' seventeen shorts in all. Reordering or skipping a call shifts every field that follows.
        Utilities.ElementConverterA(conv_buf, m_structHK.Temperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.Humidity, data_direction, GroupParamSize)

        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(0).OnTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(0).OffTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(0).Status, data_direction, GroupParamSize)

        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(1).OnTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(1).OffTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(1).Status, data_direction, GroupParamSize)

        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(2).OnTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(2).OffTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(2).Status, data_direction, GroupParamSize)

        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(3).OnTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(3).OffTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(3).Status, data_direction, GroupParamSize)


        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(4).OnTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(4).OffTemperature, data_direction, GroupParamSize)
        Utilities.ElementConverterA(conv_buf, m_structHK.EggRommDevices(4).Status, data_direction, GroupParamSize)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' The whole grid is read-only, matching this table's status-only content.
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Temperature")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Humidity")

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ''defunes number of rows and columns in the parameter's table
        m_intTableTotalColumns = 2
        ' One row with two columns: temperature in column 0 and humidity in column 1.
        m_intTableTotalRows = 1

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Temperature is stored in hundredths, and 10000 marks a missing reading, shown as dashes.
        ' For example, 2350 becomes 23.5 before TempToView formats it. IIf evaluates both
        ' branches, so TempToView runs even for the marker value.
        dg_table(0, 0, -1) = IIf(m_structHK.Temperature = 10000, "- - -", TempToView(m_structHK.Temperature / 100, False))
        ' A humidity of -1 also shows as dashes; any other value is shown as stored, without
        ' scaling.
        dg_table(0, 1, -1) = IIf(m_structHK.Humidity = -1, "- - -", m_structHK.Humidity)

        ' On the first call the lower table is still empty, so it is built without invoking the
        ' update delegate. Later calls find rows and push the rebuilt table to the lower grid.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)

    End Sub

    ''' <summary>
    ''' Rebuilds the lower-grid table from m_structHK. Row 0 holds the header labels, and rows 1 to
    ''' 5 hold device indices 0 to 4, with a label, on value, off value and status in the four
    ''' columns.
    ''' </summary>
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)

        ' Reset drops the previous columns and rows so the four columns and six rows added below
        ' do not pile onto the old ones.
        m_objDtForDownGrid.Reset()

        m_objDownGridProperties.GridCellsDefinition = New List(Of DalnoMex.GridCellDefinition)
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        Dim row As DataRow

        ' Six rows: one header row plus one per device.
        For i As Int16 = 0 To 5

            row = m_objDtForDownGrid.NewRow()
            m_objDtForDownGrid.Rows.Add(row)

        Next


        m_objDtForDownGrid.Rows(0).Item(0) = Language.Item("")
        m_objDtForDownGrid.Rows(0).Item(1) = Language("PP_ONN")
        m_objDtForDownGrid.Rows(0).Item(2) = Language("PP_OFF")
        m_objDtForDownGrid.Rows(0).Item(3) = Language("PP_Status")

        m_objDtForDownGrid.Rows(1).Item(0) = Language("PP_Heat")
        ' Heating, fan and cooling values are in hundredths, like the room temperature. Each
        ' status becomes a language key, for example status 1 gives "PP_ON_OFF1".
        m_objDtForDownGrid.Rows(1).Item(1) = TempToView(m_structHK.EggRommDevices(0).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(1).Item(2) = TempToView(m_structHK.EggRommDevices(0).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(1).Item(3) = Language.Item("PP_ON_OFF" & m_structHK.EggRommDevices(0).Status.ToString())

        m_objDtForDownGrid.Rows(2).Item(0) = Language("PP_Fan") & " 1"
        m_objDtForDownGrid.Rows(2).Item(1) = TempToView(m_structHK.EggRommDevices(1).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(2).Item(2) = TempToView(m_structHK.EggRommDevices(1).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(2).Item(3) = Language.Item("PP_ON_OFF" & m_structHK.EggRommDevices(1).Status.ToString())

        m_objDtForDownGrid.Rows(3).Item(0) = Language("PP_Fan") & " 2"
        m_objDtForDownGrid.Rows(3).Item(1) = TempToView(m_structHK.EggRommDevices(2).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(3).Item(2) = TempToView(m_structHK.EggRommDevices(2).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(3).Item(3) = Language.Item("PP_ON_OFF" & m_structHK.EggRommDevices(2).Status.ToString())

        m_objDtForDownGrid.Rows(4).Item(0) = Language("PP_Cooling")
        m_objDtForDownGrid.Rows(4).Item(1) = TempToView(m_structHK.EggRommDevices(3).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(4).Item(2) = TempToView(m_structHK.EggRommDevices(3).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(4).Item(3) = Language.Item("PP_ON_OFF" & m_structHK.EggRommDevices(3).Status.ToString())

        m_objDtForDownGrid.Rows(5).Item(0) = Language("RelayCode_HUMIDIFIER")
        ' Humidifier thresholds are shown raw, without the division by 100 or TempToView applied
        ' to the temperature rows.
        m_objDtForDownGrid.Rows(5).Item(1) = m_structHK.EggRommDevices(4).OnTemperature
        m_objDtForDownGrid.Rows(5).Item(2) = m_structHK.EggRommDevices(4).OffTemperature
        m_objDtForDownGrid.Rows(5).Item(3) = Language.Item("PP_ON_OFF" & m_structHK.EggRommDevices(4).Status.ToString())

        Try

            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.Data = m_objDtForDownGrid
            ' Any exception from pushing the table is written to the error file along with the
            ' controller ID and does not propagate to the caller.
            If UpdateGrid Then m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)

        Catch ex As Exception

            Utilities.WriteErrorToFile("Egg Room HK", "UpdateDownGrid", m_intControllerID, 0, ex.ToString(), 0, False, "", False)

        End Try


    End Sub

End Class
