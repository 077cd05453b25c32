' Shows a controller's natural ventilation status as a hot key, with a fixed 4 by 4 upper grid of
' sensor readings and a lower grid whose layout depends on two flags the controller sends.
' InitializeTable sizes the expected data as the conditions and sensors blocks plus one
' curtain-shaped record per connected curtain and tunnel. CopyData walks conv_buf in that same
' order, keeps the two flags and stores one record per connected device in m_listObjCurtainSet.
' ConvertDataFromStructureToDataTable fills the upper grid and calls UpdateDownGrid, which builds
' the lower DataTable once per flag combination and only refills its cells afterwards. The display
' methods read whatever CopyData last stored, so the data must be copied before it is shown.
Imports DalnoMex
Public Class HK_Natural
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Holds the three blocks in the single value m_structHK; its Natural_Curtains member is a
    ''' scratch record that each device's fields are read into before a copy of it is stored in the
    ''' list.
    ''' </summary>
    Private Structure p
        Dim Natural_Conditions As HK_Natural_Conditions
        Dim Natural_Sensors As HK_Natural_Sensors
        Dim Natural_Curtains As HK_Natural_Curtains
    End Structure
    ''' <summary>
    ''' These are the entry thresholds shown when the controller is not at natural: low and high
    ''' target differences for inside and outside temperature, the wind speed limits, a growth day
    ''' range and a time window.
    ''' </summary>
    Private Structure HK_Natural_Conditions
        Dim Low_In_Temp_Target_Diff As Single
        Dim High_In_Temp_Target_Diff As Single
        Dim Low_Out_Temp_Target_Diff As Single
        Dim High_Out_Temp_Target_Diff As Single

        Dim Min_Wind_Speed_to_Enter As Single
        Dim Max_Wind_Speed_to_Exit As Single

        ''' <summary>
        ''' Shown as "From -- To" in the lower grid; a time window of 0 and 0 is shown as the 24
        ''' hours text rather than two times.
        ''' </summary>
        Dim From_Day As Short
        Dim To_Day As Short
        Dim From_Time As Short
        Dim To_Time As Short
    End Structure
    ''' <summary>
    ''' Protected rather than Private because the Protected list m_listObjCurtainSet exposes this
    ''' type, and Visual Basic does not let a member expose a type less accessible than itself.
    ''' Curtains and tunnels share this one record layout.
    ''' </summary>
    Protected Structure HK_Natural_Curtains
        Dim FunctionID As UInt32 '4
        Dim TimeToNextStage As Int32 '4
        Dim AverageTemp As Single '4
        ''' <summary>
        ''' CopyData caps this at 100 before storing the record, so the lower grid never shows a
        ''' position above 100.
        ''' </summary>
        Dim CurtainPos As Single '4
        Dim MaxPos As Single '4
        Dim StepOpenTemp As Single '4
        Dim StepOpenPos As Single '4
        Dim StepCloseTemp As Single '4
        Dim StepClosePos As Single '4
        Dim MinPos As Byte '1
        ''' <summary>
        ''' Its value is appended to the "PP_Yes_No" language key in the lower grid, so 1 looks up
        ''' "PP_Yes_No1" and 0 looks up "PP_Yes_No0".
        ''' </summary>
        Dim IsWindInfluensed As Byte
    End Structure
    ''' <summary>
    ''' Follows the conditions block in conv_buf. IsAtNatural and NaturalAsTunnel decide whether any
    ''' device records come after it and whether tunnel records are among them.
    ''' </summary>
    Private Structure HK_Natural_Sensors
        Dim WindDir As Int32 '4
        Dim HumIn As Int32 '4
        Dim HumOut As Int32 '4
        ''' <summary>
        ''' A value of -1 is shown as "- - -" in the upper grid instead of a converted speed.
        ''' </summary>
        Dim WindSpeed As Single '4
        Dim OutTemp As Single '4
        Dim AvgTemp As Single '4
        Dim TargetTemp As Single '4
        Dim IsRain As Byte '1
        Dim IsAtNatural As Byte '1
        Dim NaturalAsTunnel As Byte
    End Structure
    Private m_structHK As p
    ''' <summary>
    ''' Copies of IsAtNatural and NaturalAsTunnel, taken by CopyData each time it runs. They choose
    ''' which lower layout is drawn.
    ''' </summary>
    Private m_IsNatural As Byte
    Private m_NaturalAsTunnel As Byte
    ''' <summary>
    ''' The flags the current lower DataTable layout was built for. UpdateDownGrid compares them
    ''' with the latest flags to decide whether the rows and columns must be rebuilt.
    ''' </summary>
    Private m_BuiltIsNatural As Byte
    Private m_BuiltNaturalAsTunnel As Byte

    Private m_objDownGridProperties As GridProperties

    ''' <summary>
    ''' Recomputes the row and column counts from the DataTable on every read, so the counts follow
    ''' a rebuilt layout without any other bookkeeping. The grid is also set read-only here, with no
    ''' headers and no caption.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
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

    ''' <summary>
    ''' Filled only by CopyData, in buffer order: connected curtains first, then connected tunnels.
    ''' UpdateDownGrid reads it with a running index in that same order.
    ''' </summary>
    Protected m_listObjCurtainSet As New List(Of HK_Natural_Curtains)
    ''' <summary>
    ''' When True, the next UpdateDownGrid call adds the rows and columns before filling them.
    ''' InitializeTable sets it, and so does a change of flags. It is cleared once a layout has been
    ''' built.
    ''' </summary>
    Private Refresh_Grid As Boolean

    ''' <summary>
    ''' No table of the project names this hot key's command: 223, free in every family, lies
    ''' between the natural program's set point (222) and its table (224).
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 223
        ' The upper grid's labels stand in its cells, as the other label and value hot keys lay
        ' them out (Temperature And Humidity, Air Status): no column headers.
        _ShowColumnsHeader = False
        ' The lower DataTable is created once here. Later layout changes clear its rows and
        ' columns instead of replacing the object.
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
    End Sub

    ''' <summary>
    ''' Sizes the data expected from the controller. It also forces the next lower grid update to
    ''' build its layout.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Refresh_Grid = True

        'This table is initialized dynamically according to the number of curtains and tunnels connected
        'The amount of data that this table will get is:
        'The size of the structures that hold the data that is not related to the curtains or tunnels (conditions and sensors) and the size of the structure that holds the data of each connected curtain and tunnel. This structure describes the objects that appear below in the down datagrid

        m_intRecordSize = Utilities.sizeof(m_structHK.Natural_Conditions) + Utilities.sizeof(m_structHK.Natural_Sensors)

        ' The count covers every connected curtain and every connected tunnel, whatever the flags
        ' say. For example, with three curtains and one tunnel connected, the total is 4 curtain
        ' records plus the conditions and sensors size.
        Dim intNumOfDevices As Byte = 0
        'Count the total connected Curtains and tunnels
        For c As Byte = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Digital) Step 1
            If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", c, TypeOfIO.Digital) Then
                intNumOfDevices += 1
            End If
        Next
        For t As Byte = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Digital) Step 1
            If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", t, TypeOfIO.Digital) Then
                intNumOfDevices += 1
            End If
        Next
        'Calculates the sizes of the data that belongs to the curtains and tunnels and adds the size of the other structures
        m_intTotalTableDataSize = intNumOfDevices * Utilities.sizeof(m_structHK.Natural_Curtains) + m_intRecordSize

    End Sub

    ''' <summary>
    ''' Moves data between conv_buf and m_structHK in the given direction. All conversion calls
    ''' share intIndex, so the order of the calls below is the buffer layout, and reordering any of
    ''' them shifts every field after it.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Conversion starts at position 1 of conv_buf.
        Dim intIndex As Integer = 1

        ' The list is emptied on every call and rebuilt from the buffer, so it reflects only the
        ' latest data. If the natural flag is not 1, it stays empty.
        m_listObjCurtainSet.Clear()

        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.Low_In_Temp_Target_Diff, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.High_In_Temp_Target_Diff, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.Low_Out_Temp_Target_Diff, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.High_Out_Temp_Target_Diff, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.Min_Wind_Speed_to_Enter, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.Max_Wind_Speed_to_Exit, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.From_Day, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.To_Day, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.From_Time, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Conditions.To_Time, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.WindDir, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.HumIn, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.HumOut, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.WindSpeed, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.OutTemp, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.AvgTemp, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.TargetTemp, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.IsRain, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.IsAtNatural, data_direction, intIndex)
        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Sensors.NaturalAsTunnel, data_direction, intIndex)

        ' These flags are taken before any device records are read, because they decide whether
        ' those records follow and how many there are.
        m_IsNatural = m_structHK.Natural_Sensors.IsAtNatural
        m_NaturalAsTunnel = m_structHK.Natural_Sensors.NaturalAsTunnel

        'Reads the Curtain and Tunnels records after the non curtain or tunnel data
        If m_IsNatural = 1 Then
            ' Reads one record per connected curtain, in curtain number order. Unconnected
            ' curtains take no space in the buffer.
            For c As Short = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Digital) Step 1
                If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", c, TypeOfIO.Digital) Then

                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.FunctionID, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.TimeToNextStage, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.AverageTemp, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.CurtainPos, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.MaxPos, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepOpenTemp, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepOpenPos, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepCloseTemp, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepClosePos, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.MinPos, data_direction, intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.IsWindInfluensed, data_direction, intIndex)

                    ' Caps the position at 100 before the record is stored.
                    If m_structHK.Natural_Curtains.CurtainPos > 100 Then
                        m_structHK.Natural_Curtains.CurtainPos = 100
                    End If

                    ' Natural_Curtains is a structure, so Add stores a copy. Reusing the same
                    ' scratch member for the next device does not change records already in the
                    ' list.
                    m_listObjCurtainSet.Add(m_structHK.Natural_Curtains)
                End If

            Next
            ' Tunnel records are read only when the tunnel flag is also 1. They go after all
            ' curtain records, using the same layout and cap.
            If m_NaturalAsTunnel = 1 Then
                For t As Short = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Digital) Step 1
                    If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", t, TypeOfIO.Digital) Then

                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.FunctionID, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.TimeToNextStage, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.AverageTemp, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.CurtainPos, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.MaxPos, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepOpenTemp, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepOpenPos, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepCloseTemp, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.StepClosePos, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.MinPos, data_direction, intIndex)
                        Utilities.ElementConverterA(conv_buf, m_structHK.Natural_Curtains.IsWindInfluensed, data_direction, intIndex)

                        If m_structHK.Natural_Curtains.CurtainPos > 100 Then
                            m_structHK.Natural_Curtains.CurtainPos = 100
                        End If

                        m_listObjCurtainSet.Add(m_structHK.Natural_Curtains)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lines up the upper grid: columns 0 and 2 hold labels and are left-aligned, while columns 1
    ''' and 3 hold values and are centred.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    ''' <summary>
    ''' The upper grid is fixed at 4 by 4, matching the cells that
    ''' ConvertDataFromStructureToDataTable fills.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' Fills the upper grid as label and value pairs: each label sits at second index 0 or 2 and
    ''' its value sits at the next index. It then refreshes the lower grid.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = Language("PP_Wind_Speed")
        dg_table(1, 0) = Language("PP_Wind_Direction")
        dg_table(2, 0) = Language("PP_Out_Temp")
        dg_table(3, 0) = Language("PP_Avg_Temp")

        ' IIf evaluates both branches, so WindSpeedView is called even when the speed is -1. Only
        ' the text returned depends on the test.
        dg_table(0, 1) = IIf(m_structHK.Natural_Sensors.WindSpeed = -1, "- - -", String.Format("{0:0.0}", WindSpeedView(m_structHK.Natural_Sensors.WindSpeed)))
        dg_table(1, 1) = HumToView(CSng(m_structHK.Natural_Sensors.WindDir))
        dg_table(2, 1) = TempToViewNew(m_structHK.Natural_Sensors.OutTemp)
        dg_table(3, 1) = TempToViewNew(m_structHK.Natural_Sensors.AvgTemp)

        dg_table(0, 2) = Language("PP_Target_Temp")
        dg_table(1, 2) = Language("PP_Rain")
        dg_table(2, 2) = Language("PP_Hum_In") & " %"
        dg_table(3, 2) = Language("PP_Hum_Out") & " %"

        dg_table(0, 3) = TempToViewNew(m_structHK.Natural_Sensors.TargetTemp)
        dg_table(1, 3) = RainToView(CSng(m_structHK.Natural_Sensors.IsRain))
        dg_table(2, 3) = HumToView(CSng(m_structHK.Natural_Sensors.HumIn))
        dg_table(3, 3) = HumToView(CSng(m_structHK.Natural_Sensors.HumOut))

        ' The argument is taken before UpdateDownGrid runs. On the first call the table has no
        ' rows yet, so the layout is built but not sent to the lower grid; later calls send it.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)

    End Sub

    ''' <summary>
    ''' Builds the lower DataTable when needed and fills its cells from m_structHK and
    ''' m_listObjCurtainSet, then passes it on through m_objUpdateLowerGridMethod when UpdateGrid is
    ''' True.
    ''' </summary>
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        Dim rowNew As DataRow

        Dim indexCurtain As Short
        Dim indexTunnel As Short
        Dim indexCurrentCurtain As Short
        Dim indexCurtainSet As Byte = 0
        Dim indexDatatableRows As Byte = 0

        ' The layout depends on the natural and tunnel flags, so it is built again when they change.
        If Not Refresh_Grid AndAlso (m_IsNatural <> m_BuiltIsNatural OrElse m_NaturalAsTunnel <> m_BuiltNaturalAsTunnel) Then
            ' Both rows and columns are removed so the other branch can add its own shape: 2
            ' columns by 5 rows for the conditions, or 1 label column plus device columns by 11
            ' rows.
            m_objDtForDownGrid.Rows.Clear()
            m_objDtForDownGrid.Columns.Clear()
            Refresh_Grid = True
        End If

        ' A flag of 0 shows the entry conditions. Any other value takes the device layout below.
        If m_IsNatural = 0 Then

            If Refresh_Grid Then

                m_objDtForDownGrid.Columns.Add()
                m_objDtForDownGrid.Columns.Add()

                ' Adds five rows, indexes 0 to 4, one for each condition line filled below.
                For indexDatatableRows = 0 To 4 Step 1
                    rowNew = m_objDtForDownGrid.NewRow()
                    m_objDtForDownGrid.Rows.Add(rowNew)
                Next
            End If

            m_objDtForDownGrid.Rows(0).Item(0) = Language("PP_Between_Growth_Days") & " : "
            m_objDtForDownGrid.Rows(1).Item(0) = Language("PP_Time_Frame") & " : "
            m_objDtForDownGrid.Rows(2).Item(0) = Language("PP_Between_InTemp") & " : "
            m_objDtForDownGrid.Rows(3).Item(0) = Language("PP_Between_OutTemp") & " : "
            m_objDtForDownGrid.Rows(4).Item(0) = Language("PP_Between_Wind_Speed") & " : "

            m_objDtForDownGrid.Rows(0).Item(1) = m_structHK.Natural_Conditions.From_Day & " -- " & m_structHK.Natural_Conditions.To_Day
            ' Both times at 0 means no time limit, so the 24 hours text is shown in place of a
            ' time range.
            If m_structHK.Natural_Conditions.From_Time = 0 And m_structHK.Natural_Conditions.To_Time = 0 Then
                m_objDtForDownGrid.Rows(1).Item(1) = Language("PP_24_Hours")
            Else
                m_objDtForDownGrid.Rows(1).Item(1) = Utilities.FromNumToTime(m_structHK.Natural_Conditions.From_Time) & " -- " & Utilities.FromNumToTime(m_structHK.Natural_Conditions.To_Time)
            End If
            m_objDtForDownGrid.Rows(2).Item(1) = TempToView(m_structHK.Natural_Conditions.Low_In_Temp_Target_Diff) & " -- " & TempToView(m_structHK.Natural_Conditions.High_In_Temp_Target_Diff)
            m_objDtForDownGrid.Rows(3).Item(1) = TempToView(m_structHK.Natural_Conditions.Low_Out_Temp_Target_Diff) & " -- " & TempToView(m_structHK.Natural_Conditions.High_Out_Temp_Target_Diff)
            m_objDtForDownGrid.Rows(4).Item(1) = String.Format("{0:0.0}", WindSpeedView(m_structHK.Natural_Conditions.Min_Wind_Speed_to_Enter)) & " -- " & String.Format("{0:0.0}", WindSpeedView(m_structHK.Natural_Conditions.Max_Wind_Speed_to_Exit))

        Else

            If Refresh_Grid Then
                'Add columns for the datatable -------------------------
                m_objDtForDownGrid.Columns.Add()

                ' Adds eleven rows, indexes 0 to 10. Row 0 holds the device names; rows 1 to 10
                ' hold one field each.
                For indexDatatableRows = 0 To 10 Step 1
                    rowNew = m_objDtForDownGrid.NewRow()
                    m_objDtForDownGrid.Rows.Add(rowNew)
                    If indexDatatableRows = 0 Then
                        m_objDtForDownGrid.Rows(indexDatatableRows).Item(0) = ""
                    Else
                        ' Arithmetic binds tighter than &, so row 1 looks up "PP_Natural_HotKey0"
                        ' and row 10 looks up "PP_Natural_HotKey9".
                        m_objDtForDownGrid.Rows(indexDatatableRows).Item(0) = Language("PP_Natural_HotKey" & indexDatatableRows - 1)
                    End If
                Next

                ' One column for every possible curtain, connected or not. Column c then belongs
                ' to curtain c, and column 0 keeps the labels.
                For indexCurtain = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Digital) Step 1
                    m_objDtForDownGrid.Columns.Add()
                Next

                If m_NaturalAsTunnel = 1 Then
                    For indexTunnel = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Digital) Step 1
                        m_objDtForDownGrid.Columns.Add()
                    Next
                End If

            End If

            'The columns of the datagrid follow all possible curtains; m_listObjCurtainSet holds only the connected ones
            'Add the Name of the Curtains in each of the datagrid columns----

            For indexCurtain = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Digital) Step 1
                ' indexCurtainSet counts only connected devices. For example, with four possible
                ' curtains and only curtains 1 and 3 connected, column 1 shows list item 0, column
                ' 2 shows dashes, column 3 shows list item 1 and column 4 shows dashes. This works
                ' only if the connection state matches what CopyData saw.
                m_objDtForDownGrid.Rows(0).Item(indexCurtain) = "Curt" & indexCurtain
                If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", indexCurtain, TypeOfIO.Digital) Then
                    m_objDtForDownGrid.Rows(1).Item(indexCurtain) = TempToViewNew(m_listObjCurtainSet.Item(indexCurtainSet).AverageTemp)
                    m_objDtForDownGrid.Rows(2).Item(indexCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).CurtainPos)
                    m_objDtForDownGrid.Rows(3).Item(indexCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).TimeToNextStage)
                    m_objDtForDownGrid.Rows(4).Item(indexCurtain) = String.Format("{0:0}", TempToViewNew(m_listObjCurtainSet.Item(indexCurtainSet).StepOpenTemp))
                    m_objDtForDownGrid.Rows(5).Item(indexCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).StepOpenPos)
                    m_objDtForDownGrid.Rows(6).Item(indexCurtain) = String.Format("{0:0}", TempToViewNew(m_listObjCurtainSet.Item(indexCurtainSet).StepCloseTemp))
                    m_objDtForDownGrid.Rows(7).Item(indexCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).StepClosePos)
                    m_objDtForDownGrid.Rows(8).Item(indexCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).MinPos)
                    m_objDtForDownGrid.Rows(9).Item(indexCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).MaxPos)
                    m_objDtForDownGrid.Rows(10).Item(indexCurtain) = Language("PP_Yes_No" & m_listObjCurtainSet.Item(indexCurtainSet).IsWindInfluensed)
                    indexCurtainSet += 1
                Else
                    ' An unconnected device gets dashes in rows 1 to 10 and uses up no list item.
                    For indexDatatableRows = 1 To 10 Step 1
                        m_objDtForDownGrid.Rows(indexDatatableRows).Item(indexCurtain) = "- - -"
                    Next
                End If

            Next

            If m_NaturalAsTunnel = 1 Then
                ' Tunnel columns come after every possible curtain column. With four possible
                ' curtains, tunnel 1 is column 5.
                indexCurrentCurtain = m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Digital)
                For indexTunnel = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Digital) Step 1
                    m_objDtForDownGrid.Rows(0).Item(indexTunnel + indexCurrentCurtain) = "Tun" & indexTunnel
                    If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", indexTunnel, TypeOfIO.Digital) Then
                        ' indexCurtainSet carries on from the curtain loop, because CopyData
                        ' stored the tunnel records after all the curtain records.
                        m_objDtForDownGrid.Rows(1).Item(indexTunnel + indexCurrentCurtain) = TempToViewNew(m_listObjCurtainSet.Item(indexCurtainSet).AverageTemp)
                        m_objDtForDownGrid.Rows(2).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).CurtainPos)
                        m_objDtForDownGrid.Rows(3).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).TimeToNextStage)
                        m_objDtForDownGrid.Rows(4).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", TempToViewNew(m_listObjCurtainSet.Item(indexCurtainSet).StepOpenTemp))
                        m_objDtForDownGrid.Rows(5).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).StepOpenPos)
                        m_objDtForDownGrid.Rows(6).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", TempToViewNew(m_listObjCurtainSet.Item(indexCurtainSet).StepCloseTemp))
                        m_objDtForDownGrid.Rows(7).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).StepClosePos)
                        m_objDtForDownGrid.Rows(8).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).MinPos)
                        m_objDtForDownGrid.Rows(9).Item(indexTunnel + indexCurrentCurtain) = String.Format("{0:0}", m_listObjCurtainSet.Item(indexCurtainSet).MaxPos)
                        m_objDtForDownGrid.Rows(10).Item(indexTunnel + indexCurrentCurtain) = Language("PP_Yes_No" & m_listObjCurtainSet.Item(indexCurtainSet).IsWindInfluensed)
                        indexCurtainSet += 1
                    Else
                        For indexDatatableRows = 1 To 10 Step 1
                            m_objDtForDownGrid.Rows(indexDatatableRows).Item(indexTunnel + indexCurrentCurtain) = "- - -"
                        Next
                    End If


                Next
            End If

        End If

        ' Once the layout is built it is reused while the flags stay the same. Later calls only fill
        ' cells, relying on the row and column counts created here.
        Refresh_Grid = False
        ' Records the flags this layout was built for, so the next call rebuilds it only if they
        ' have changed.
        m_BuiltIsNatural = m_IsNatural
        m_BuiltNaturalAsTunnel = m_NaturalAsTunnel

        ' Only passing the table on is guarded. An exception while filling the cells above reaches
        ' the caller, while one raised here is written to the error file and not rethrown.
        Try
            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.Data = m_objDtForDownGrid
            If UpdateGrid Then
                ' Skipped on the first call, when the DataTable had no rows before the layout was
                ' built.
                m_objUpdateLowerGridMethod(m_objDownGridProperties) ' Update CurrentGuide Table to display
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("HotKey - Natural", "UpdateDownGrid", CByte(m_intControllerID), 0, ex.ToString)
        End Try
    End Sub

End Class
