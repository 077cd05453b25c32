' Holds the static-pressure settings in a SysStaticPressure structure and moves them between a
' byte buffer, a two-column settings grid and back. Both the buffer layout and the grid rows
' depend on Table_Version (1, or 2 and 66) and on the vent mode (VentMode 0 or any other).
' CopyData serializes or deserializes the fields in a fixed order, and
' ConvertDataFromStructureToDataTable and PrepareGridForDisplay fill and format the grid.
' ValueValidation checks each edited cell against ranges and neighbouring cells, and UpdateStruct
' writes the grid back into the structure. InitializeTable must run first, because it keeps the
' related Sys_VentilationLevels object used by precision validation and builds the device list
' that version 2 standard mode needs for the second pressure fan combo. Row numbers are shared by
' the fill, validate and update methods, so moving a row in one method means moving it in all of
' them.
Imports DalnoMex

Public Class Sys_StaticPressure
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Current setting values; CopyData reads and writes them against conv_buf, and the grid
    ''' methods convert them to and from table cells.
    ''' </summary>
    Public m_structSysPressure As SysStaticPressure

    ''' <summary>
    ''' Set only when InitializeTable finds a related object whose type name is
    ''' Sys_VentilationLevels; precision validation of rows 8 and 9 reads FirstTunnelLevel from it,
    ''' so without such an object those rows throw NullReferenceException.
    ''' </summary>
    Protected m_objSysVentLevelsStruct As Sys_VentilationLevels

    ''' <summary>
    ''' Maps a device id to its display text, inserted in the order none, tunnel fans, exhaust fans;
    ''' version 2 standard mode stores the key and uses the position as the combo index.
    ''' </summary>
    Private m_listTunnelFan As New Dictionary(Of Integer, String)

#Region "Constructor"

    Public Sub New()

        m_intTableCommandID = 105
        _ShowColumnsHeader = False
        enable_send_to = True

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property TunnelPress As Byte
        Get
            Return m_structSysPressure.Tunnel_press
        End Get
    End Property

    ''' <summary>
    ''' Casts the raw stored byte to the SIDE_VENT enumeration without a range check, so a byte with
    ''' no matching member comes back as that bare number.
    ''' </summary>
    Public ReadOnly Property SideVent As modConsts.SIDE_VENT
        Get
            Return CType(m_structSysPressure.SideVent, modConsts.SIDE_VENT)
        End Get
    End Property

#End Region

#Region "Methods"

#Region "Public Methods"

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Everything below, including building the device list, is skipped when no related objects
        ' are given, which leaves m_listTunnelFan empty.
        If _RelatedObjects.Count > 0 Then
            Dim arrKeys As List(Of Integer)
            For i = 0 To _RelatedObjects.Count - 1
                Select Case _RelatedObjects(i).GetType.Name
                    Case "Sys_VentilationLevels"
                        ' Matches on the runtime type name string; if several objects match, the
                        ' last one wins.
                        m_objSysVentLevelsStruct = CType(_RelatedObjects(i), Sys_VentilationLevels)
                End Select
            Next

            'Develop combo for second pressures fan
            m_listTunnelFan.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, CStr(Language.Item("PP_NONE")))
            arrKeys = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan"))

            ' Each tunnel fan is shown as the group display name, a space and its device number;
            ' Dictionary.Add throws on a repeated key, so the ids must all differ from each other
            ' and from the NONE id, and a second InitializeTable call would fail on the NONE
            ' entry.
            For k = 0 To arrKeys.Count - 1
                m_listTunnelFan.Add(arrKeys(k), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan") & " " & m_objDevicesGroupsManager.DeviceNumber(arrKeys(k)))
            Next

            ' Exhaust fans are added after all tunnel fans, so their combo positions come after
            ' every tunnel fan.
            arrKeys = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan"))
            For k = 0 To arrKeys.Count - 1
                m_listTunnelFan.Add(arrKeys(k), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan") & " " & m_objDevicesGroupsManager.DeviceNumber(arrKeys(k)))
            Next

        End If
    End Sub

    ''' <summary>
    ''' Version 66 shares the version 2 layout; any other version leaves both buffer and structure
    ''' untouched.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)

        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2, 66
                CopyDataVer2(data_direction)
        End Select

    End Sub

    ''' <summary>
    ''' index starts at 1 and each ElementConverterA call takes the next field in call order, so
    ''' this sequence is the version 1 byte layout; Motor and the Byte SecondPressureFan appear only
    ''' in this layout.
    ''' </summary>
    Protected Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' Local placeholder for the retired setting: it keeps that slot in the layout, and
        ' whatever is read into it is dropped when the method returns.
        Dim retval As Byte

        '*** do not change order of copy data ***
        ElementConverterA(conv_buf, m_structSysPressure.SideVent, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Motor, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.TR_Start_Fan, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.STD_MinTunLevel, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Wind_Gust, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Tunnel_press, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.TransitionTunnel, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.EmergecyOpen, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Min_Level_Low_Press, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Tunnel_Low_Press, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Press_Produce_Time, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.AtticAdvanceOpen, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.SecondPressureFan, data_direction, index)

        'remove old Slack vent setup setting
        ElementConverterA(conv_buf, retval, data_direction, index)


        ElementConverterA(conv_buf, m_structSysPressure.PressEmergencyDelay, data_direction, index)

        ' The two temperatures are the last fields in version 1 but the first in version 2.
        ElementConverterA(conv_buf, m_structSysPressure.Pressure_Low_Temp, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Pressure_Hi_Temp, data_direction, index)

    End Sub

    ''' <summary>
    ''' Version 2 layout: Motor and the Byte SecondPressureFan are gone, and the second fan is
    ''' stored as the 32-bit SecondPressureFanVer2, a key of m_listTunnelFan.
    ''' </summary>
    Protected Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' Same placeholder role as in version 1, but here the retired slot is the last item.
        Dim retval As Byte

        '*** do not change order of copy data ***
        ElementConverterA(conv_buf, m_structSysPressure.Pressure_Low_Temp, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Pressure_Hi_Temp, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.SecondPressureFanVer2, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.PressEmergencyDelay, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.SideVent, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.TR_Start_Fan, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.STD_MinTunLevel, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Wind_Gust, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Tunnel_press, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.TransitionTunnel, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.EmergecyOpen, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Min_Level_Low_Press, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Tunnel_Low_Press, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.Press_Produce_Time, data_direction, index)
        ElementConverterA(conv_buf, m_structSysPressure.AtticAdvanceOpen, data_direction, index)

        'remove old Slack vent setup setting
        ElementConverterA(conv_buf, retval, data_direction, index)

    End Sub

    ''' <summary>
    ''' Returns True whatever the version-specific method returned, and does nothing for versions
    ''' other than 1, 2 and 66.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Me.Table_Version
            Case 1
                PrepareGridForDisplayVer1(dg_display)
            Case 2, 66
                PrepareGridForDisplayVer2(dg_display)
        End Select

        Return True
    End Function

    Public Function PrepareGridForDisplayVer1(ByRef dg_display As datagridDisplay) As Boolean

        Try
            'General form setup
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            ' Column 0 holds the row names, so only column 1 can be edited.
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' Rows 1 to 3 become combo boxes; UpdateStruct reads these rows through
            ' dg_display.Item rather than dg_table.
            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell

            'Add list to dg_display cell [row_num, col_num]
            dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No0")
            ' The two assignments give the options in suffix order 0 then 1, so option n matches
            ' the text built from the key prefix plus a stored value of n in
            ' ConvertDataFromStructureToDataTable.
            dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No1")

            dg_display.ComboCellList(2, 1) = Language.Item("PP_Yes_No0")
            dg_display.ComboCellList(2, 1) = Language.Item("PP_Yes_No1")

            dg_display.ComboCellList(3, 1) = Language.Item("PP_Min_Vent_Press_Combo0")
            dg_display.ComboCellList(3, 1) = Language.Item("PP_Min_Vent_Press_Combo1")

            'Combo box only for STD vent mode
            If m_objProgramSetup.VentMode = 0 Then
                ' Rows 4 and 5 hold the temperatures converted by DiffToView, shown with one
                ' decimal.
                dg_display.CellFormat(4, 1) = "{0:0.0}"
                dg_display.CellFormat(5, 1) = "{0:0.0}"
            Else
                ' In standard mode row 8 shows Motor, and its option order again follows the
                ' PP_Slow_Fast suffix.
                dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
                dg_display.ComboCellList(8, 1) = Language.Item("PP_Slow_Fast0")
                dg_display.ComboCellList(8, 1) = Language.Item("PP_Slow_Fast1")
                'Second pressure fan device combo developing
                SetScondPressureDeviceCombo(dg_display)
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function PrepareGridForDisplayVer2(ByRef dg_display As datagridDisplay) As Boolean

        Try
            'General form setup
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell

            'Add list to dg_display cell [row_num, col_num]
            dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No0")
            dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No1")

            dg_display.ComboCellList(2, 1) = Language.Item("PP_Yes_No0")
            dg_display.ComboCellList(2, 1) = Language.Item("PP_Yes_No1")

            dg_display.ComboCellList(3, 1) = Language.Item("PP_Min_Vent_Press_Combo0")
            dg_display.ComboCellList(3, 1) = Language.Item("PP_Min_Vent_Press_Combo1")

            'Combo box only for STD vent mode
            If m_objProgramSetup.VentMode = 0 Then
                dg_display.CellFormat(4, 1) = "{0:0.0}"
                dg_display.CellFormat(5, 1) = "{0:0.0}"
            Else
                ' In version 2 standard mode row 8 is the second pressure fan, and its options
                ' come from m_listTunnelFan.
                dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
                'Second pressure fan device combo developing
                For i As Int16 = 0 To m_listTunnelFan.Count - 1
                    ' Option i is the text of the i-th key, the same position UpdateStruct turns
                    ' back into a key, so the dictionary must not change between display and
                    ' update.
                    dg_display.ComboCellList(8, 1) = m_listTunnelFan(m_listTunnelFan.Keys(i))
                Next
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds a row 10 list of NONE, then TunnelFan1 to the group maximum, then ExhaustFan1 onward;
    ''' if MaxDevicesInGroup gives 20 tunnel fans, positions 1 to 20 are tunnel fans and exhaust
    ''' fans start at 21, the same split Get2ndPressureString decodes.
    ''' </summary>
    Protected Overridable Sub SetScondPressureDeviceCombo(ByRef dg_display As datagridDisplay)
        Dim i As UInt32

        ' Position 0 is the literal text NONE, not a Language entry.
        dg_display.ComboCellList(10, 1) = "NONE"

        For i = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan")
            dg_display.ComboCellList(10, 1) = Language.Item("DeviceGroup_TunnelFan" & i)
        Next

        For i = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan")
            dg_display.ComboCellList(10, 1) = Language.Item("DeviceGroup_ExhaustFan" & i)
        Next
    End Sub


    ''' <summary>
    ''' Precision mode (VentMode 0) gets 12 rows, 0 to 11, which matches its fill and validation
    ''' code; any other mode gets 9.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10

        If m_objProgramSetup.VentMode = 0 Then
            m_intTableTotalRows += 2
        Else
            m_intTableTotalRows = 9
        End If
    End Sub


    ''' <summary>
    ''' Same version dispatch as CopyData; other versions leave the table unfilled.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Me.Table_Version
            Case 1
                ConvertDataFromStructureToDataTableVer1(dg_table)
            Case 2, 66
                ConvertDataFromStructureToDataTableVer2(dg_table)
        End Select
    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As datagridTable)
        Dim rows As Integer

        'set names in colls "0"
        If (m_objProgramSetup.VentMode = 0) Then      'Precision Vent mode
            ' Names come from keys numbered from 20, so rows 0 to 11 use PP_Set_Points20 to
            ' PP_Set_Points31; rows 4 and 5 are renamed just below.
            For rows = 0 To m_intTableTotalRows - 1

                dg_table(rows, 0) = Language.Item("PP_Set_Points" & rows + 20)

            Next

            dg_table(4, 0) = Language.Item("Static_pressure_Set_Low_Incoming_Air")
            dg_table(5, 0) = Language.Item("Static_pressure_Set_High_Incoming_Air")


            'set values
            dg_table(0, 1) = m_structSysPressure.Wind_Gust    ' "Wind Gust Safety Override"
            ' Each combo row shows the text whose key is the prefix plus the stored byte, so a
            ' stored 1 shows the PP_Yes_No1 text.
            dg_table(1, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.Tunnel_press)  'Tunnel Pressure Stabilization 
            dg_table(2, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.TransitionTunnel) 'Transition Tunnel Pressure Stabilization 
            dg_table(3, 1) = Language.Item("PP_Min_Vent_Press_Combo" & m_structSysPressure.SideVent)  'Slack Vent Setup 

            'in Celсius or Farengate degree
            dg_table(4, 1) = DiffToView(m_structSysPressure.Pressure_Low_Temp)
            dg_table(5, 1) = DiffToView(m_structSysPressure.Pressure_Hi_Temp)

            dg_table(6, 1) = m_structSysPressure.PressEmergencyDelay          'Pressure Emergency Delay
            dg_table(7, 1) = m_structSysPressure.EmergecyOpen 'Open CV Pressure Emergency Percentage
            dg_table(8, 1) = m_structSysPressure.Min_Level_Low_Press  'set low  levels
            dg_table(9, 1) = m_structSysPressure.Tunnel_Low_Press  'set low  levels
            dg_table(10, 1) = m_structSysPressure.Press_Produce_Time
            dg_table(11, 1) = m_structSysPressure.AtticAdvanceOpen 'Attic Advance Open After Pressure Emergency

        Else        'standart Vent mode

            For rows = 0 To m_intTableTotalRows - 1
                ' With 9 rows this names rows 0 to 8 from PP_S_Set_Points4 to PP_S_Set_Points12.
                dg_table(rows, 0) = Language.Item("PP_S_Set_Points" & rows + 4)
            Next

            'set values
            dg_table(0, 1) = m_structSysPressure.Wind_Gust    ' "Wind Gust Safety Override"
            dg_table(1, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.Tunnel_press)  'Tunnel Pressure Stabilization 
            dg_table(2, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.TransitionTunnel) 'Transition Tunnel Pressure Stabilization 
            dg_table(3, 1) = Language.Item("PP_Min_Vent_Press_Combo" & m_structSysPressure.SideVent)  'Slack Vent Setup 

            dg_table(4, 1) = m_structSysPressure.PressEmergencyDelay          'Pressure Emergency Delay
            dg_table(5, 1) = m_structSysPressure.EmergecyOpen 'Open CV Pressure Emergency Percentage
            dg_table(6, 1) = m_structSysPressure.STD_MinTunLevel
            dg_table(7, 1) = m_structSysPressure.TR_Start_Fan

            dg_table(8, 1) = Language.Item("PP_Slow_Fast" & m_structSysPressure.Motor)
            dg_table(9, 1) = m_structSysPressure.Press_Produce_Time

            ' Row 10 is named and filled here rather than by the loop above, which stops at row 8.
            dg_table(10, 1) = Get2ndPressureString()
            dg_table(10, 0) = Language.Item("Sys_StaticPressure_Struct.SecondPressureFan")

        End If

        ' Called after every cell has been written, so it works on the finished table.
        UpdateHelpArray(dg_table)

    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer2(ByRef dg_table As datagridTable)
        Dim rows As Integer

        'set names in colls "0"
        If (m_objProgramSetup.VentMode = 0) Then      'Precision Vent mode
            For rows = 0 To m_intTableTotalRows - 1

                dg_table(rows, 0) = Language.Item("PP_Set_Points" & rows + 20)

            Next

            dg_table(4, 0) = Language.Item("Static_pressure_Set_Low_Incoming_Air")
            dg_table(5, 0) = Language.Item("Static_pressure_Set_High_Incoming_Air")


            'set values
            dg_table(0, 1) = m_structSysPressure.Wind_Gust    ' "Wind Gust Safety Override"
            dg_table(1, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.Tunnel_press)  'Tunnel Pressure Stabilization 
            dg_table(2, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.TransitionTunnel) 'Transition Tunnel Pressure Stabilization 
            dg_table(3, 1) = Language.Item("PP_Min_Vent_Press_Combo" & m_structSysPressure.SideVent)  'Slack Vent Setup 

            'in Celсius or Farengate degree
            dg_table(4, 1) = DiffToView(m_structSysPressure.Pressure_Low_Temp)
            dg_table(5, 1) = DiffToView(m_structSysPressure.Pressure_Hi_Temp)

            dg_table(6, 1) = m_structSysPressure.PressEmergencyDelay          'Pressure Emergency Delay
            dg_table(7, 1) = m_structSysPressure.EmergecyOpen 'Open CV Pressure Emergency Percentage
            dg_table(8, 1) = m_structSysPressure.Min_Level_Low_Press  'set low  levels
            dg_table(9, 1) = m_structSysPressure.Tunnel_Low_Press  'set low  levels
            dg_table(10, 1) = m_structSysPressure.Press_Produce_Time
            dg_table(11, 1) = m_structSysPressure.AtticAdvanceOpen 'Attic Advance Open After Pressure Emergency

        Else        'standart Vent mode

            For rows = 0 To m_intTableTotalRows - 1
                ' Version 2 standard names are numbered from the row itself, PP_Set_Points_STD0 to
                ' PP_Set_Points_STD8.
                dg_table(rows, 0) = Language.Item("PP_Set_Points_STD" & rows)
            Next

            'set values
            dg_table(0, 1) = m_structSysPressure.Wind_Gust    ' "Wind Gust Safety Override"
            dg_table(1, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.Tunnel_press)  'Tunnel Pressure Stabilization 
            dg_table(2, 1) = Language.Item("PP_Yes_No" & m_structSysPressure.TransitionTunnel) 'Transition Tunnel Pressure Stabilization 
            dg_table(3, 1) = Language.Item("PP_Min_Vent_Press_Combo" & m_structSysPressure.SideVent)  'Slack Vent Setup 

            dg_table(4, 1) = m_structSysPressure.PressEmergencyDelay          'Pressure Emergency Delay
            dg_table(5, 1) = m_structSysPressure.EmergecyOpen 'Open CV Pressure Emergency Percentage
            dg_table(6, 1) = m_structSysPressure.STD_MinTunLevel
            dg_table(7, 1) = m_structSysPressure.TR_Start_Fan

            ' Looks the stored device id up in m_listTunnelFan; Dictionary.Item throws
            ' KeyNotFoundException if the id is not a key, which includes the case where the list
            ' was never built.
            dg_table(8, 1) = m_listTunnelFan.Item(m_structSysPressure.SecondPressureFanVer2)

        End If

        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' In standard mode, version 1 writes Motor (its 9 rows end there), and other versions write
    ''' SecondPressureFanVer2. Row numbers here must match the rows filled in
    ''' ConvertDataFromStructureToDataTable.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Combo rows 1 to 3 are read from dg_display and the others from dg_table; fields with no
        ' row in the current mode, such as Motor in precision mode, keep their last values.
        If (m_objProgramSetup.VentMode = 0) Then      'Precision Vent mode
            m_structSysPressure.Wind_Gust = dg_table(0, 1)                'Wind Gust Safety Override
            m_structSysPressure.Tunnel_press = dg_display.Item(1, 1)       'Tunnel Pressure Stabilization 
            m_structSysPressure.TransitionTunnel = dg_display.Item(2, 1)  'Transition Tunnel Pressure Stabilization 
            m_structSysPressure.SideVent = dg_display.Item(3, 1)          'Slack Vent Setup 

            ' DiffToTransmit is paired with the DiffToView calls that filled these two rows.
            m_structSysPressure.Pressure_Low_Temp = DiffToTransmit(dg_table(4, 1))
            m_structSysPressure.Pressure_Hi_Temp = DiffToTransmit(dg_table(5, 1))

            m_structSysPressure.PressEmergencyDelay = dg_table(6, 1)        'Pressure Emergency Delay
            m_structSysPressure.EmergecyOpen = dg_table(7, 1)               'Open CV Pressure Emergency Percentage
            m_structSysPressure.Min_Level_Low_Press = dg_table(8, 1)        'set low  levels
            m_structSysPressure.Tunnel_Low_Press = dg_table(9, 1)           'set low  levels
            m_structSysPressure.Press_Produce_Time = dg_table(10, 1)
            m_structSysPressure.AtticAdvanceOpen = dg_table(11, 1)          'Attic Advance Open After Pressure Emergency

        Else       'standart Vent mode

            m_structSysPressure.Wind_Gust = dg_table(0, 1)                  'Wind Gust Safety Override
            m_structSysPressure.Tunnel_press = dg_display.Item(1, 1)       'Tunnel Pressure Stabilization 
            m_structSysPressure.TransitionTunnel = dg_display.Item(2, 1)  'Transition Tunnel Pressure Stabilization 
            m_structSysPressure.SideVent = dg_display.Item(3, 1)          'Slack Vent Setup 

            m_structSysPressure.PressEmergencyDelay = dg_table(4, 1)        'Pressure Emergency Delay
            m_structSysPressure.EmergecyOpen = dg_table(5, 1)               'Open CV Pressure Emergency Percentage
            m_structSysPressure.STD_MinTunLevel = dg_table(6, 1)
            m_structSysPressure.TR_Start_Fan = dg_table(7, 1)

            If Me.Table_Version = 1 Then
                m_structSysPressure.Motor = dg_display.Item(8, 1)
            Else
                ' The combo position selects the key at that position, so position 0 stores the
                ' NONE device id; version 66 also takes this branch.
                m_structSysPressure.SecondPressureFanVer2 = CType(m_listTunnelFan.Keys(dg_display.Item(8, 1)), Integer)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Called for each edited cell; a rejected value is replaced by the cell's help_array entry and
    ''' an accepted one is copied into help_array, so help_array keeps the last accepted value of
    ''' each cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If m_objProgramSetup.VentMode = 0 Then      'Precision Vent mode
            ValueValidationPrecision(row_num, col_num, dg_table)

        Else    'Standart Vent mode
            ValueValidationStandard(row_num, col_num, dg_table)

        End If

    End Sub

    Private Sub ValueValidationStandard(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim MinVal As Object = 0
        Dim MaxVal As Object = 0
        Dim retval As Object = dg_table(row_num, col_num)

        Select Case row_num
            ' Combo rows are not range checked: rows 1 to 3, plus row 8, which is a combo in
            ' standard mode.
            Case 1, 2, 3, 8       'do not validate
                Return

        End Select

        ' An empty cell reverts to its help_array value with no message; so does a value that is
        ' not numeric or that Utilities.CheckMinus rejects.
        If retval.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            If Not (Utilities.CheckMinus(retval)) Or Not IsNumeric(retval) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If

        ' Any row not listed below keeps MinVal and MaxVal at 0 for the check at the end.
        Select Case row_num
            Case 0
                ' Row 0's upper limit depends on m_intMemoryVersion: 0 to 21 allows up to 60, and
                ' any other value allows up to 180.
                If m_intMemoryVersion >= 0 And m_intMemoryVersion <= 21 Then
                    MaxVal = 60
                Else
                    MaxVal = 180
                End If
                MinVal = 0

            Case 4
                MaxVal = 600
                MinVal = 10

            Case 5
                MaxVal = 100
                MinVal = 0

            Case 6
                ' Row 6 is checked here and then caps row 7: a row 6 value of 40 with row 7 at 55
                ' lowers row 7 to 40 in both the table and help_array. The method then exits
                ' before the general check below.
                MaxVal = 100
                MinVal = 0
                If Not Utilities.CheckMinMaxValue(retval, MinVal, MaxVal) Then
                    Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), MinVal, MaxVal)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub

                Else    'update help array
                    help_array(row_num, col_num) = retval

                End If

                If dg_table(row_num + 1, col_num) > dg_table(row_num, col_num) Then
                    dg_table(row_num + 1, col_num) = dg_table(row_num, col_num)
                    help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                End If

                Exit Sub

            Case 7
                ' Row 7 may not exceed the current row 6 value, which keeps TR_Start_Fan at or
                ' below STD_MinTunLevel.
                MaxVal = dg_table(row_num - 1, col_num)
                MinVal = 0

        End Select

        'check value
        If Not Utilities.CheckMinMaxValue(retval, MinVal, MaxVal) Then
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), MinVal, MaxVal)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else    'update help array
            help_array(row_num, col_num) = retval
        End If


    End Sub

    Private Sub ValueValidationPrecision(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim MinVal As Object = 0
        Dim MaxVal As Object = 0
        Dim retval As Object = dg_table(row_num, col_num)

        ' Only the three combo rows skip validation in precision mode.
        Select Case row_num
            Case 1, 2, 3
                Return

        End Select

        If retval.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            If Not (Utilities.CheckMinus(retval)) Or Not IsNumeric(retval) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If

        Select Case row_num
            Case 0
                If m_intMemoryVersion >= 0 And m_intMemoryVersion <= 21 Then
                    MaxVal = 60
                Else
                    MaxVal = 180
                End If

                MinVal = 0

            Case 4
                ' The limits are passed through DiffToView so they are compared in the same unit
                ' as the displayed temperature.
                MinVal = DiffToView(-27.8)
                MaxVal = DiffToView(-5.6)

                ' A low value above the current high value in row 5 is refused: the message shows
                ' the high value as the maximum, and the cell reverts to its help_array value with
                ' one decimal.
                If Val((dg_table(row_num, col_num, -1))) > Val((dg_table(row_num + 1, col_num, -1))) Then
                    Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), MinVal, Val((dg_table(row_num + 1, col_num, -1))))
                    dg_table(row_num, col_num) = String.Format("{0:0.0}", Val((help_array(row_num, col_num))))
                    Exit Sub
                End If

            Case 5
                MinVal = DiffToView(-27.8)
                MaxVal = DiffToView(0)

                ' A high value below the current low value pulls row 4 down to it instead of being
                ' refused; for example, low -10.0 and a new high of -15 make the low -15.0. The
                ' method returns here, so this path skips the range check and the help_array
                ' update for row 5.
                If Val((dg_table(row_num, col_num, -1))) < Val((dg_table(row_num - 1, col_num, -1))) Then
                    dg_table(row_num - 1, col_num) = String.Format("{0:0.0}", Val((dg_table(row_num, col_num, -1))))
                    help_array(row_num - 1, col_num) = String.Format("{0:0.0}", retval)
                    Exit Sub
                End If

            Case 6
                MaxVal = 600
                MinVal = 10

            Case 7

                MaxVal = 100
                MinVal = 0

            Case 8
                ' With a nonzero FirstTunnelLevel L, row 8 is limited to 0..L and row 9 to L..30;
                ' for L = 12, row 8 accepts 0 to 12 and row 9 accepts 12 to 30.
                If m_objSysVentLevelsStruct.FirstTunnelLevel <> 0 Then      '2 vent mode or 1 vent mode
                    MaxVal = m_objSysVentLevelsStruct.FirstTunnelLevel
                    MinVal = 0
                Else        'All levels are live
                    ' When FirstTunnelLevel is 0, row 8 is limited to 30 and row 9 is raised to
                    ' row 8 when it is lower; if row 9 needs no change, the value goes through the
                    ' same check again at the end.
                    MaxVal = 30
                    MinVal = 0

                    'check value
                    If Not Utilities.CheckMinMaxValue(retval, MinVal, MaxVal) Then
                        Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), MinVal, MaxVal)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub

                    Else    'update help array
                        help_array(row_num, col_num) = retval

                    End If

                    If Val((dg_table(row_num + 1, col_num, -1))) < Val((dg_table(row_num, col_num, -1))) Then
                        dg_table(row_num + 1, col_num, -1) = dg_table(row_num, col_num, -1)
                        help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num, -1)
                        Exit Sub
                    End If
                End If

            Case 9
                If m_objSysVentLevelsStruct.FirstTunnelLevel <> 0 Then      '2 vent mode or 1 vent mode
                    MaxVal = 30
                    MinVal = m_objSysVentLevelsStruct.FirstTunnelLevel
                Else            'all levels are live
                    MaxVal = 30
                    ' Here row 9's lower limit is the current row 8 value instead of
                    ' FirstTunnelLevel.
                    MinVal = dg_table(row_num - 1, col_num, -1)

                    'check value
                    If Not Utilities.CheckMinMaxValue(retval, MinVal, MaxVal) Then
                        Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), MinVal, MaxVal)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                End If

            Case 10
                MaxVal = 30
                MinVal = 6

            Case 11
                MaxVal = 300
                MinVal = 0

        End Select

        'check value
        If Not Utilities.CheckMinMaxValue(retval, MinVal, MaxVal) Then
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), MinVal, MaxVal)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else    'update help array
            help_array(row_num, col_num) = retval
        End If

    End Sub

    ''' <summary>
    ''' 0 means none, 1 to 20 are tunnel fans, and 21 to 30 are exhaust fans. Tunnel fans show the
    ''' stored number and exhaust fans their number within the group, so 23 shows as the exhaust
    ''' label followed by 3. Any value above
    ''' 30 gives an empty string.
    ''' </summary>
    Protected Overridable Function Get2ndPressureString() As String
        Get2ndPressureString = ""

        ' Reads the version 1 Byte field SecondPressureFan; version 2 keeps a device id in
        ' SecondPressureFanVer2 and shows it through m_listTunnelFan instead.
        Select Case m_structSysPressure.SecondPressureFan
            Case 0
                Get2ndPressureString = CStr(Language.Item("Relay_layout_None"))

            Case 1 To 20
                Get2ndPressureString = Language.Item("Relay_layout_TunnelFan") & m_structSysPressure.SecondPressureFan

            Case 21 To 30
                Get2ndPressureString = Language.Item("Relay_layout_ExhFan") & (m_structSysPressure.SecondPressureFan - 20)

            Case Else
                'pass
        End Select
    End Function

    ''' <summary>
    ''' Only SideVent is added; because it is a Byte, it is boxed into the list as a value, so later
    ''' changes to the structure do not reach that list entry.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As System.Collections.Generic.List(Of Object))
        VariablesList.Add(m_structSysPressure.SideVent)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Buffer order comes from the ElementConverterA call sequences in CopyDataVer1 and
    ''' CopyDataVer2, not from this declaration order, and each layout uses only some of these
    ''' fields.
    ''' </summary>
    Public Structure SysStaticPressure
        Dim SideVent As Byte
        Dim Motor As Byte
        Dim TR_Start_Fan As Byte
        Dim STD_MinTunLevel As Byte
        Dim Wind_Gust As Byte
        Dim Tunnel_press As Byte
        Dim TransitionTunnel As Byte
        Dim EmergecyOpen As Byte
        Dim Min_Level_Low_Press As Byte
        Dim Tunnel_Low_Press As Byte
        Dim Press_Produce_Time As Byte
        Dim AtticAdvanceOpen As Byte
        Dim SecondPressureFan As Byte

        ''' <summary>
        ''' PressEmergencyDelay is the only 16-bit field, which lets it hold row limits up to 600.
        ''' </summary>
        Dim PressEmergencyDelay As Int16        'short
        Dim Pressure_Low_Temp As Single         'float
        Dim Pressure_Hi_Temp As Single          'float
        ''' <summary>
        ''' Used only by the version 2 layout and display, and holds a key of m_listTunnelFan.
        ''' </summary>
        Dim SecondPressureFanVer2 As Integer        'int32
    End Structure


End Class
