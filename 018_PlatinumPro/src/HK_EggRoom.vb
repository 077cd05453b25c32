' Shows the egg room reading as a one-row upper grid of temperature and humidity and a read-only
' lower grid that lists five controlled devices with their on and off set points and relay status.
' The constructor sizes the record from a structure holding five device entries. CopyData moves
' the fields in a fixed order. Each ConvertDataFromStructureToDataTable call rebuilds the lower
' grid's DataTable from the structure and, after the first fill, pushes it through
' m_objUpdateLowerGridMethod.
Imports DalnoMex
Imports System.Windows.Forms

Public Class HK_EggRoom
    Inherits cPlatinumProTable

    Private m_structHK As HK_EggRoomStruct

    Public Sub New()
        m_intTableCommandID = 272
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
        ' ReDim uses 4 as the upper bound, which gives five devices at indexes 0 to 4, matching
        ' what CopyData and UpdateDownGrid read.
        m_structHK = New HK_EggRoomStruct(4)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub
    Private m_objDownGridProperties As New GridProperties
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            ' Counts are taken from the DataTable on each read, so they follow the latest
            ' UpdateDownGrid rebuild.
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
        ' Field order here is the record layout: temperature, then humidity, then on, off and
        ' status for devices 0 to 4. t starts at 1 and is shared by all of these calls.
        Dim t As Integer = 1
        ElementConverterA(conv_buf, m_structHK.Temperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.Humidity, data_direction, t)

        ElementConverterA(conv_buf, m_structHK.EggRommDevices(0).OnTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(0).OffTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(0).Status, data_direction, t)

        ElementConverterA(conv_buf, m_structHK.EggRommDevices(1).OnTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(1).OffTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(1).Status, data_direction, t)

        ElementConverterA(conv_buf, m_structHK.EggRommDevices(2).OnTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(2).OffTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(2).Status, data_direction, t)

        ElementConverterA(conv_buf, m_structHK.EggRommDevices(3).OnTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(3).OffTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(3).Status, data_direction, t)

        ElementConverterA(conv_buf, m_structHK.EggRommDevices(4).OnTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(4).OffTemperature, data_direction, t)
        ElementConverterA(conv_buf, m_structHK.EggRommDevices(4).Status, data_direction, t)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Temperature")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Humidity")

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 2
        MyBase.m_intTableTotalRows = 1
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' 10000 is a no-reading value and is shown as "- - -". Any other value is in hundredths,
        ' so 2350 becomes 23.5 before it reaches TempToView. IIf evaluates both branches, so
        ' TempToView runs either way.
        dg_table(0, 0, -1) = IIf(m_structHK.Temperature = 10000, "- - -", TempToView(m_structHK.Temperature / 100, False))
        ' A humidity of -1 shows the placeholder. The percent sign is appended to whichever value
        ' IIf returns.
        dg_table(0, 1, -1) = IIf(m_structHK.Humidity = -1, "- - -", m_structHK.Humidity) & "%"

        ' The lower grid is pushed only once its table already has rows, so the first call fills
        ' the table without invoking the update delegate.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)
    End Sub

    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)

        ' Reset clears columns, rows and schema, so each call rebuilds the table and its cell
        ' definitions from scratch.
        m_objDtForDownGrid.Reset()
        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

        '------------------------------------------------------------
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        Dim dr As DataRow
        ' There are six rows: row 0 holds the column titles, and rows 1 to 5 hold devices 0 to 4.
        For i As Int16 = 0 To 5
            dr = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(dr)
        Next

        m_objDtForDownGrid.Rows(0).Item(0) = Language("")
        m_objDtForDownGrid.Rows(0).Item(1) = Language("PP_ONN")
        m_objDtForDownGrid.Rows(0).Item(2) = Language("PP_OFF")
        m_objDtForDownGrid.Rows(0).Item(3) = Language("PP_Status")

        m_objDtForDownGrid.Rows(1).Item(0) = Language("PP_Heat")
        m_objDtForDownGrid.Rows(1).Item(1) = TempToView(m_structHK.EggRommDevices(0).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(1).Item(2) = TempToView(m_structHK.EggRommDevices(0).OffTemperature / 100, False)
        ' Status is appended to the language key, so a status of 1 looks up "PP_On_Off1".
        m_objDtForDownGrid.Rows(1).Item(3) = Language("PP_On_Off" & m_structHK.EggRommDevices(0).Status.ToString)

        m_objDtForDownGrid.Rows(2).Item(0) = Language("PP_Fan") & " 1"
        m_objDtForDownGrid.Rows(2).Item(1) = TempToView(m_structHK.EggRommDevices(1).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(2).Item(2) = TempToView(m_structHK.EggRommDevices(1).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(2).Item(3) = Language("PP_On_Off" & m_structHK.EggRommDevices(1).Status.ToString)

        m_objDtForDownGrid.Rows(3).Item(0) = Language("PP_Fan") & " 2"
        m_objDtForDownGrid.Rows(3).Item(1) = TempToView(m_structHK.EggRommDevices(2).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(3).Item(2) = TempToView(m_structHK.EggRommDevices(2).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(3).Item(3) = Language("PP_On_Off" & m_structHK.EggRommDevices(2).Status.ToString)

        m_objDtForDownGrid.Rows(4).Item(0) = Language("PP_Cooling")
        m_objDtForDownGrid.Rows(4).Item(1) = TempToView(m_structHK.EggRommDevices(3).OnTemperature / 100, False)
        m_objDtForDownGrid.Rows(4).Item(2) = TempToView(m_structHK.EggRommDevices(3).OffTemperature / 100, False)
        m_objDtForDownGrid.Rows(4).Item(3) = Language("PP_On_Off" & m_structHK.EggRommDevices(3).Status.ToString)

        m_objDtForDownGrid.Rows(5).Item(0) = Language("RelayCode_HUMIDIFIER")
        ' The humidifier row shows its on and off values as raw percentages, without the division
        ' by 100 used for the temperature rows.
        m_objDtForDownGrid.Rows(5).Item(1) = m_structHK.EggRommDevices(4).OnTemperature & "%"
        m_objDtForDownGrid.Rows(5).Item(2) = m_structHK.EggRommDevices(4).OffTemperature & "%"
        m_objDtForDownGrid.Rows(5).Item(3) = Language("PP_On_Off" & m_structHK.EggRommDevices(4).Status.ToString)

        '------------------------------------------------------------
        Try
            ' Failures here, including in the update delegate, are written to the error file and
            ' not rethrown, so a display error does not stop the conversion.
            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.Data = m_objDtForDownGrid
            If UpdateGrid = True Then
                m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
            End If
        Catch ex As Exception
            WriteErrorToFile("Egg Room HK", "UpdateDownGrid", m_intControllerID, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    Private Structure HK_EggRoomStruct
        Public Temperature As Int16
        Public Humidity As Int16

        Public EggRommDevices() As EggRommDevice

        Public Sub New(ByVal TotalDevices As Byte)
            ReDim EggRommDevices(TotalDevices)
        End Sub
    End Structure
    ''' <summary>
    ''' Each device holds on and off set points, in hundredths of a degree for temperature rows or
    ''' in percent for the humidifier, plus a status that is appended to a language key for display.
    ''' </summary>
    Private Structure EggRommDevice
        Public OnTemperature As Int16
        Public OffTemperature As Int16
        Public Status As Int16  'Relays
    End Structure
End Class
