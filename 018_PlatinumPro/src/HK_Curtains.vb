' Builds a read-only four-column grid of tunnel, curtain, inlet and attic vent readings from one
' record of three parallel Short arrays: targets, positions and steps. CopyData moves the arrays
' through the conversion buffer conv_buf, SetRowsAndColsNum sizes the grid, PrepareGridForDisplay
' sets alignment and localized headers, and ConvertDataFromStructureToDataTable writes names and
' values into fixed rows. The base class uses an 8-row layout, the broiler variant picks an 8-row
' or a 12-row layout from the vent mode, and the layers variant always writes the 12-row layout.
' Positions are kept in tenths and shown as whole numbers. A device reported as not connected
' shows a blank or a "---" marker instead of its position.
Imports DalnoMex

''' <summary>
''' Holds one record for table command 86 and lays out eight rows: four tunnel rows, a spacer at row
''' 4, two inlet rows at 5 and 6, and the attic row at 7.
''' </summary>
Public Class HK_CurtainsBase
    Inherits cPlatinumProTable

    'Ventilation, Tunnel Curtains structures

    Protected Const TOTAL_VENTS As Byte = 15

    ' The grid's columns: the device name, its target, its position and its step.
    Protected Shared ReadOnly colName As Integer? = 0
    Protected Shared ReadOnly colTarget As Integer? = 1
    ''' <summary>
    ''' Although named as a second target, this column shows the device position, divided by ten
    ''' before display.
    ''' </summary>
    Protected Shared ReadOnly colTarget2 As Integer? = 2
    Protected Shared ReadOnly colStep As Integer? = 3

    ''' <summary>
    ''' The three arrays run in parallel, one element per device index; CopyData converts them in
    ''' the order declared here, so that order is the record's field layout.
    ''' </summary>
    Protected Structure HK_Curtain_Struct
        Public VentTarget() As Short
        Public VentPosition() As Short
        Public StepNo() As Short

        ''' <summary>
        ''' TotalVent is used as a ReDim upper bound, so New HK_Curtain_Struct(14) gives each array
        ''' 15 elements, 0 to 14.
        ''' </summary>
        Sub New(TotalVent)
            ReDim VentTarget(TotalVent)
            ReDim VentPosition(TotalVent)
            ReDim StepNo(TotalVent)
        End Sub
    End Structure

    Protected m_structHK As HK_Curtain_Struct


    Public Sub New(ByVal memory_version As Memory_Version)

        MyBase.new()

        ' Command ID that identifies this table to the base class; the existing note names the
        ' parameter block it refers to.
        m_intTableCommandID = 86  'mv_dv_RW_VentilationTunnelCurtains_Params_1

        m_structHK = New HK_Curtain_Struct(TOTAL_VENTS - 1)

        ' Measured only after the arrays are allocated above, so the record size reflects them;
        ' the same value becomes the record size.
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

    End Sub


    ''' <summary>
    ''' Adds nothing to the base initialization.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    ''' <summary>
    ''' Passes every element of the three arrays through ElementConverterA with conv_buf, always in
    ''' one order: all 15 targets, then all 15 positions, then all 15 steps. Both data directions
    ''' run the same loops, so the loop order defines where each field sits in the buffer.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim field_size As Integer
        Dim item_index As Integer
        Dim item_value As Object


        ' The same field size is passed for every element of all three arrays.
        field_size = 1

        For item_index = 0 To m_structHK.VentTarget.Length - 1
            ' Each element goes through the Object item_value and is stored back after the call,
            ' so whatever the converter leaves in item_value replaces the array element.
            item_value = m_structHK.VentTarget(item_index)
            Utilities.ElementConverterA(conv_buf, item_value, data_direction, field_size)
            m_structHK.VentTarget(item_index) = item_value
        Next

        For item_index = 0 To m_structHK.VentPosition.Length - 1
            item_value = m_structHK.VentPosition(item_index)
            Utilities.ElementConverterA(conv_buf, item_value, data_direction, field_size)
            m_structHK.VentPosition(item_index) = item_value
        Next

        For item_index = 0 To m_structHK.StepNo.Length - 1
            item_value = m_structHK.StepNo(item_index)
            Utilities.ElementConverterA(conv_buf, item_value, data_direction, field_size)
            m_structHK.StepNo(item_index) = item_value
        Next
    End Sub

    ''' <summary>
    ''' Centers the three value columns, locks the grid against editing, and leaves the name column
    ''' without a header; the position column format drops any decimals.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(colTarget.Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(colTarget2.Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(colStep.Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(colTarget.Value).HeaderText = Language("HK_CurtainTargetHeader")
        dg_display.TheDataGrid.Columns(colTarget2.Value).HeaderText = Language("HK_CurtainPositionHeader")
        dg_display.TheDataGrid.Columns(colStep.Value).HeaderText = Language("HK_CurtainStepHeader")
        dg_display.TheDataGrid.Columns(colName.Value).HeaderText = ""

        dg_display.ColumnFormat(colTarget2.Value) = "{0:0}"

        Return True

    End Function

    ''' <summary>
    ''' Fixed at 8 rows to cover rows 0 to 7, which ConvertDataFromStructureToDataTable writes.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 8
    End Sub

    ''' <summary>
    ''' Writes names first, then values; later writes overwrite earlier ones, so the clearing of
    ''' rows 4 to 7 must stay after the device loop.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Integer
        Dim vent As CurtainsDevices

        For i = 0 To 3
            '--Tunnel Vents
            dg_table(i, colName.Value, -1) = Language("VentMode_Tunnel") & " " & i + 1
        Next
        dg_table(4, colName.Value, -1) = ""

        ' Inlet row names are set only in this mode; otherwise rows 5 and 6 get no name here,
        ' though their positions and steps are still written.
        If m_enumVentMode = VentMode.Temperature_Compensated_Time Then
            dg_table(5, colName.Value, -1) = Language("FirstVent")
            dg_table(6, colName.Value, -1) = Language("SecondVent")
        End If

        dg_table(7, colName.Value, -1) = Language("Sys_Param_Attic_Header")

        i = 0
        ' Fills consecutive rows from 0, one per CurtainsDevices value from Tunnel_Curtain_1
        ' through Attic, so which row a device lands on follows the enum order; rows 4 to 7 are
        ' then rewritten below.
        For vent = CurtainsDevices.Tunnel_Curtain_1 To CurtainsDevices.Attic
            dg_table(i, colTarget.Value, -1) = m_structHK.VentTarget(vent)
            ' Positions are stored in tenths, so a raw 347 becomes 34.7 and shows as 35.
            dg_table(i, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(vent) / 10.0)
            dg_table(i, colStep.Value, -1) = m_structHK.StepNo(vent)
            i += 1
        Next

        ' Row 4 is the spacer; the device loop wrote into it, so all three value cells are
        ' cleared.
        dg_table(4, colTarget.Value, -1) = ""
        dg_table(4, colTarget2.Value, -1) = ""
        dg_table(4, colStep.Value, -1) = ""

        ' Inlet and attic rows never show a target.
        For i = 5 To 7
            dg_table(i, colTarget.Value, -1) = ""
        Next

        dg_table(7, colStep.Value, -1) = ""


        '--Inlet
        If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, 1) Then dg_table(5, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet1) / 10.0) Else dg_table(5, colTarget2.Value, -1) = ""
        dg_table(5, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet1)

        If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, 1) Then dg_table(6, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet2) / 10.0) Else dg_table(6, colTarget2.Value, -1) = ""
        dg_table(6, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet2)

        '--Aux
        dg_table(7, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Attic) / 10.0)

    End Sub

End Class


''' <summary>
''' Adds a 12-row layout for Temperature_Compensated_Time mode, with curtain rows ahead of tunnel
''' rows, and marks unconnected devices with "---" instead of leaving them blank.
''' </summary>
Public Class HK_CurtainsBroiler
    Inherits HK_CurtainsBase
    Public Sub New(ByVal memory_version As Memory_Version)

        MyBase.new(memory_version)
    End Sub

    ''' <summary>
    ''' Same grid setup as the base class; it covers both row layouts because the columns are the
    ''' same.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(colTarget.Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(colTarget2.Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(colStep.Value) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(colTarget.Value).HeaderText = Language("HK_CurtainTargetHeader")
        dg_display.TheDataGrid.Columns(colTarget2.Value).HeaderText = Language("HK_CurtainPositionHeader")
        dg_display.TheDataGrid.Columns(colStep.Value).HeaderText = Language("HK_CurtainStepHeader")
        dg_display.TheDataGrid.Columns(colName.Value).HeaderText = ""

        dg_display.ColumnFormat(colTarget2.Value) = "{0:0}"

        Return True

    End Function

    ''' <summary>
    ''' Needs SetRowsAndColsNum to have run for the same vent mode, because the natural ventilation
    ''' branch clears targets over m_intTableTotalRows rows.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim vent As CurtainsDevices
        Dim dev_addr As Short

        ' dev_addr is the 1-based device address checked for each curtain; it is reset to 1 before
        ' the tunnel loop.
        dev_addr = 1

        '--Attic-Inverse
        If m_enumVentMode = VentMode.Temperature_Compensated_Time Then
            ' Curtain names take one row per device in the CurtainOpen group, starting at row 0.
            For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", 1) - 1
                dg_table(i, colName.Value, -1) = Language("PP_Curtain") & " " & i + 1
            Next

            For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", 1) - 1
                ' Tunnel names start at a row equal to the tunnel group's size; with 4 tunnels
                ' they land on rows 4 to 7.
                dg_table(i + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", 1), colName.Value, -1) = Language("VentMode_Tunnel") & " " & i + 1
            Next
            dg_table(8, colName.Value, -1) = ""
            dg_table(9, colName.Value, -1) = Language("FirstVent")
            dg_table(10, colName.Value, -1) = Language("SecondVent")
            dg_table(11, colName.Value, -1) = Language("Sys_Param_Attic_Header")
            i = 0
            ' Values go from row 0, one row per enum value from Curtain_1 to Curtain_4, and the
            ' tunnel loop carries on from the row where this loop stopped.
            For vent = CurtainsDevices.Curtain_1 To CurtainsDevices.Curtain_4
                dg_table(i, colTarget.Value, -1) = m_structHK.VentTarget(vent)

                ' The position shows "---" unless the CurtainOpen device at dev_addr is connected;
                ' the target and step are written either way.
                If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", dev_addr, 1) Then
                    dg_table(i, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(vent) / 10.0)
                Else
                    dg_table(i, colTarget2.Value, -1) = "---"

                End If
                dg_table(i, colStep.Value, -1) = m_structHK.StepNo(vent)
                i += 1
                dev_addr = dev_addr + 1
            Next
            dev_addr = 1
            For vent = CurtainsDevices.Tunnel_Curtain_1 To CurtainsDevices.Tunnel_Curtain_4
                dg_table(i, colTarget.Value, -1) = m_structHK.VentTarget(vent)
                If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", dev_addr, 1) Then
                    dg_table(i, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(vent) / 10.0)
                Else
                    dg_table(i, colTarget2.Value, -1) = "---"
                End If
                dg_table(i, colStep.Value, -1) = m_structHK.StepNo(vent)
                i += 1
                dev_addr = dev_addr + 1

            Next
            ' Row 8 is the spacer between the vent rows and the inlet rows.
            dg_table(8, colTarget.Value, -1) = ""
            dg_table(8, colTarget2.Value, -1) = ""
            dg_table(8, colStep.Value, -1) = ""

            For i = 9 To 11
                dg_table(i, colTarget.Value, -1) = ""
            Next

            dg_table(11, colStep.Value, -1) = ""

            '--Inlet
            If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, 1) Then dg_table(9, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet1) / 10.0) Else dg_table(9, colTarget2.Value, -1) = "---"

            dg_table(9, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet1)

            If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, 1) Then dg_table(10, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet2) / 10.0) Else dg_table(10, colTarget2.Value, -1) = "---"
            dg_table(10, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet2)

            '--Aux
            dg_table(11, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Attic) / 10.0)
            ' With natural ventilation on, every target cell is blanked, including those just
            ' written.
            If m_enumNaturalVentilation = YES_NO.YES Then
                For i = 0 To m_intTableTotalRows - 1
                    dg_table(i, colTarget.Value, -1) = ""
                Next
            End If


        Else


            ' Outside that mode the 8-row layout is used; tunnel rows get no target and always
            ' show their position, whether or not they are connected.
            For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", 1) - 1
                '--Tunnel Vents
                dg_table(i, colName.Value, -1) = Language("VentMode_Tunnel") & " " & i + 1
            Next
            dg_table(4, colName.Value, -1) = ""

            dg_table(5, colName.Value, -1) = Language("FirstVent")
            dg_table(6, colName.Value, -1) = Language("SecondVent")
            dg_table(7, colName.Value, -1) = Language("Sys_Param_Attic_Header")

            i = 0
            For vent = CurtainsDevices.Tunnel_Curtain_1 To CurtainsDevices.Tunnel_Curtain_4
                dg_table(i, colTarget.Value, -1) = ""
                dg_table(i, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(vent) / 10.0)
                dg_table(i, colStep.Value, -1) = m_structHK.StepNo(vent)
                i += 1
            Next

            dg_table(4, colTarget.Value, -1) = ""
            dg_table(4, colTarget2.Value, -1) = ""
            dg_table(4, colStep.Value, -1) = ""

            For i = 5 To 7
                dg_table(i, colTarget.Value, -1) = ""
            Next

            dg_table(7, colStep.Value, -1) = ""

            '--Inlet
            If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, 1) Then dg_table(5, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet1) / 10.0) Else dg_table(5, colTarget2.Value, -1) = "---"
            dg_table(5, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet1)
            If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, 1) Then dg_table(6, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet2) / 10.0) Else dg_table(6, colTarget2.Value, -1) = "---"

            dg_table(6, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet2)
            '--Aux
            dg_table(7, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Attic) / 10.0)
        End If
    End Sub


    ''' <summary>
    ''' The row count follows the vent mode and has to match the layout
    ''' ConvertDataFromStructureToDataTable chooses for that mode.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        If m_enumVentMode = VentMode.Temperature_Compensated_Time Then
            m_intTableTotalRows = 12

        Else
            m_intTableTotalRows = 8
        End If
    End Sub
End Class

''' <summary>
''' Always writes the 12-row curtain-and-tunnel layout, whatever the vent mode; grid setup and row
''' count come from HK_CurtainsBroiler.
''' </summary>
Public Class HK_CurtainsLayers
    Inherits HK_CurtainsBroiler
    Public Sub New(ByVal memory_version As Memory_Version)

        MyBase.new(memory_version)
    End Sub


    ''' <summary>
    ''' Same rows and connection rules as the broiler's 12-row layout, except for how natural
    ''' ventilation blanks targets.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim vent As CurtainsDevices
        Dim dev_addr As Short


        dev_addr = 1

        '--Attic-Inverse

        For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", 1) - 1
            dg_table(i, colName.Value, -1) = Language("PP_Curtain") & " " & i + 1
        Next


        For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", 1) - 1
            dg_table(i + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", 1), colName.Value, -1) = Language("VentMode_Tunnel") & " " & i + 1
        Next

        dg_table(8, colName.Value, -1) = ""
        dg_table(9, colName.Value, -1) = Language("FirstVent")
        dg_table(10, colName.Value, -1) = Language("SecondVent")
        dg_table(11, colName.Value, -1) = Language("Sys_Param_Attic_Header")
        i = 0
        For vent = CurtainsDevices.Curtain_1 To CurtainsDevices.Curtain_4
            ' Natural ventilation is read from m_objProgramSetup and applied per row as targets
            ' are written, rather than clearing them afterwards.
            If m_objProgramSetup.NaturalVentilation = YES_NO.YES Then
                dg_table(i, colTarget.Value, -1) = ""
            Else
                dg_table(i, colTarget.Value, -1) = m_structHK.VentTarget(vent)
            End If

            If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", dev_addr, 1) Then
                dg_table(i, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(vent) / 10.0)
            Else
                dg_table(i, colTarget2.Value, -1) = "---"

            End If
            dg_table(i, colStep.Value, -1) = m_structHK.StepNo(vent)
            i += 1
            dev_addr = dev_addr + 1
        Next
        dev_addr = 1
        ' Continues from the row after the last curtain, with dev_addr restarted at 1 for the
        ' TunnelOpen group.
        For vent = CurtainsDevices.Tunnel_Curtain_1 To CurtainsDevices.Tunnel_Curtain_4
            If m_objProgramSetup.NaturalVentilation = YES_NO.YES Then
                dg_table(i, colTarget.Value, -1) = ""
            Else
                dg_table(i, colTarget.Value, -1) = m_structHK.VentTarget(vent)
            End If
            If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", dev_addr, 1) Then
                dg_table(i, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(vent) / 10.0)
            Else
                dg_table(i, colTarget2.Value, -1) = "---"
            End If
            dg_table(i, colStep.Value, -1) = m_structHK.StepNo(vent)
            i += 1
            dev_addr = dev_addr + 1

        Next
        dg_table(8, colTarget.Value, -1) = ""
        dg_table(8, colTarget2.Value, -1) = ""
        dg_table(8, colStep.Value, -1) = ""

        For i = 9 To 11
            dg_table(i, colTarget.Value, -1) = ""
        Next

        dg_table(11, colStep.Value, -1) = ""

        '--Inlet
        If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, 1) Then dg_table(9, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet1) / 10.0) Else dg_table(9, colTarget2.Value, -1) = "---"

        dg_table(9, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet1)

        If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, 1) Then dg_table(10, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet2) / 10.0) Else dg_table(10, colTarget2.Value, -1) = "---"
        dg_table(10, colStep.Value, -1) = m_structHK.StepNo(CurtainsDevices.Inlet2)

        '--Aux
        dg_table(11, colTarget2.Value, -1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Attic) / 10.0)

    End Sub

End Class
