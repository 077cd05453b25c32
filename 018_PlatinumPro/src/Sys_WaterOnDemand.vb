' Edits the water-on-demand system record (command ID 239): a flush pressure and the ID of an
' output device. InitializeTable creates the record and builds m_listWOD, the ID-to-name list
' offered in the device combo. The grid methods then map between stored IDs and positions in that
' list. CopyData handles only table version 1, and pressure passes through PressureToView and
' PressureToTransmit between grid and record.
Imports System.Windows.Forms
Imports DalnoMex

Public Class Sys_WaterOnDemand
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Holds a boxed Sys_WaterOnDemand_Struct whose fields are reached late-bound; it is Nothing
    ''' until InitializeTable runs.
    ''' </summary>
    Private m_structSysWaterOnDemand As Object
    ''' <summary>
    ''' Maps each device ID to its display name; the key order is also the combo item order.
    ''' </summary>
    Private m_listWOD As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

    Public Sub New()
        MyBase.New
        m_intTableCommandID = 239
        Me._ShowColumnsHeader = False
        enable_send_to = True ' allows to use SendTo commmand
    End Sub

    Private Structure Sys_WaterOnDemand_Struct
        Public FlushPressure As Single
        Public DeviceId As Integer
    End Structure


    Public Property Flush_Pressure As Single
        Get
            Return (m_structSysWaterOnDemand.FlushPressure)
        End Get
        Set(value As Single)

            m_structSysWaterOnDemand.FlushPressure = value

        End Set
    End Property

    Public Property Device_Id As Integer
        Get
            Return (m_structSysWaterOnDemand.DeviceId)
        End Get
        Set(value As Integer)

            m_structSysWaterOnDemand.DeviceId = value

        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Rebuilt on each initialization, so values and devices from an earlier run do not remain.
        m_structSysWaterOnDemand = New Sys_WaterOnDemand_Struct
        m_listWOD.Clear()

        ' IDs of the WaterOnDemand group's AirOutput devices, copied into a new list.
        Dim list_of_id As List(Of Integer) = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("WaterOnDemand", TypeOfIO.AirOutput, True))
        ' NONE is added first, so it is item 0 of the combo; Dictionary.Add throws on a duplicate
        ' key, so no group device may share NONE_DEVICE_ID or repeat an ID.
        m_listWOD.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language("PP_NONE"))
        ' Group devices are listed only when at least one of them is connected; otherwise the
        ' combo offers NONE alone.
        If (m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WaterOnDemand", TypeOfIO.AirOutput, CARD_KIND.WATER_ON_DEMAND) = True) Then
            For i As Integer = 0 To list_of_id.Count - 1
                ' Each name is the group display name, a space, then the device number.
                m_listWOD.Add(list_of_id(i), m_objDevicesGroupsManager.GroupNameForDisplay("WaterOnDemand", CARD_KIND.WATER_ON_DEMAND) & " " & m_objDevicesGroupsManager.DeviceNumber(list_of_id(i)))
            Next
        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Versions other than 1 copy nothing, leaving the freshly created record at zero pressure
        ' and zero ID.
        Select Case Table_Version

            Case 1
                CopyDataVer1(data_direction)

            Case Else
                Exit Sub

        End Select

    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim elem_num As Integer = 1

        Try

            ' This order fixes the byte layout: the Single pressure first, then the Integer device
            ' ID.
            ElementConverterA(conv_buf,
                m_structSysWaterOnDemand.FlushPressure, data_direction, elem_num)
            ElementConverterA(conv_buf,
                m_structSysWaterOnDemand.DeviceId, data_direction, elem_num)
        Catch ex As Exception
            Throw New Exception("In Sys_Water On Demand CopyData")

        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        'Adding combo cell list for Device Number

        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        ' Items are added in key order, so combo position i corresponds to m_listWOD.Keys(i),
        ' which UpdateStruct relies on.
        For i As Integer = 0 To m_listWOD.Count - 1
            dg_display.ComboCellList(1, 1) = m_listWOD(m_listWOD.Keys(i))
        Next

        Dim strformat As String = ""
        ' Row 0 uses the display format for the pressure unit chosen in program setup.
        dg_display.CellFormat(0, 1) = m_arrayStrPressureDisplayFormat(m_objProgramSetup.PressureUnit)
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 2
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = Language("m_structSysWaterOnDemand.FlushPressure")
        dg_table(1, 0) = Language("m_structSysWaterOnDemand.DeviceId")

        ' Shown in the display pressure unit.
        dg_table(0, 1) = PressureToView(m_structSysWaterOnDemand.FlushPressure)
        ' A DeviceId that is not a key of m_listWOD (device not connected) is shown as NONE.
        If m_listWOD.ContainsKey(CInt(m_structSysWaterOnDemand.DeviceId)) Then
            dg_table(1, 1) = m_listWOD(CInt(m_structSysWaterOnDemand.DeviceId))
        Else
            dg_table(1, 1) = m_listWOD(m_objDevicesGroupsManager.NONE_DEVICE_ID)
        End If

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Converted back from the display unit before it is stored.
        m_structSysWaterOnDemand.FlushPressure = PressureToTransmit(dg_table(0, 1))
        ' The display cell is used as a position in the key order to get the device ID; position 0
        ' gives NONE_DEVICE_ID.
        m_structSysWaterOnDemand.DeviceId = m_listWOD.Keys(dg_display(1, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim tmp_min As Object = 0
        Dim tmp_max As Object = 0
        Dim tmp As Object = dg_table(row_num, col_num)

        ' Row 1 is picked from the combo, so only the pressure row goes through the checks below.
        Select Case row_num

            Case 1
                'There is no need that Device id text box value will be checked someway via the valueValidation
                Exit Sub

        End Select

        ' Input that is not numeric or that CheckMinus rejects is replaced by the last accepted
        ' value in help_array.
        If ((CheckMinus(tmp) = False) Or (IsNumeric(tmp) = False)) Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num

            Case 0

                ' The upper bound is 400000 divided by m_sngWodReduce, converted to the display
                ' unit so it compares with the typed value in the same unit.
                tmp_min = 0
                tmp_max = PressureToView(CSng(400000 / m_sngWodReduce))
        End Select

        'If the number conversion is ok, checks the value is in range.
        If CheckMinMaxValue(tmp, tmp_min, tmp_max) = False Then
            ' Out-of-range input shows the min/max message and reverts; a value in range becomes
            ' the new last accepted value.
            ShowMinMaxMsg(Language("PP_Message5"), tmp_min, tmp_max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = tmp
        End If


    End Sub

End Class
