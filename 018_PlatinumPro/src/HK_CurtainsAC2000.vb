' Shows the target, position and step of 13 curtain and vent rows, read from controller command
' 307. The record is three Short arrays of 13 entries each, and CopyData converts all targets,
' then all positions, then all steps. The controller supplies the table size, and
' SetRowsAndColsNum fixes the grid at 13 rows by 4 columns. ConvertDataFromStructureToDataTable
' maps the packed arrays onto fixed rows. Each connected device takes the next array slot through
' min_cntr, while an absent device's row shows "---" and takes its step from the slot indexed by
' that row's own device value.
Imports DalnoMex

Public Class HK_CurtainsAC2000
    Inherits cPlatinumProTable
    ''' <summary>
    ''' A single record, since the total data size is set to one record's size.
    ''' </summary>
    Protected m_structHK As HK_Curtain_Struct

    ''' <summary>
    ''' The number of vents, which equals the grid's row count.
    ''' </summary>
    Protected Const TOTAL_VENTS As Byte = 13
    Protected Structure HK_Curtain_Struct
        Public VentTarget() As Short
        Public VentPosition() As Short
        Public StepNo() As Short
        ''' <summary>
        ''' ReDim takes an upper bound, so passing TOTAL_VENTS - 1 = 12 yields 13 elements per
        ''' array.
        ''' </summary>
        Public Sub New(ByVal TotalVent)
            ReDim VentTarget(TotalVent)
            ReDim VentPosition(TotalVent)
            ReDim StepNo(TotalVent)
        End Sub
    End Structure

   Public Sub New()

        Me.m_intTableCommandID = 307
        m_boolReadTableSizeFromController = True
    End Sub

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_structHK = New HK_Curtain_Struct(TOTAL_VENTS - 1)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
        m_intTotalTableDataSize = m_intRecordSize
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("HK_CurtainTargetHeader")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("HK_CurtainPositionHeader")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("HK_CurtainStepHeader")
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        ' Column 2 shows positions formatted as whole numbers.
        dg_display.Columnformat(2) = "{0:0}"
        Return True
    End Function
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim data_size As Integer = 1
        ' All 13 targets come first, then all positions, then all steps; this order must match the
        ' buffer layout.
        For i = 0 To m_structHK.VentTarget.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.VentTarget(i), data_direction, data_size)
        Next
        For i = 0 To m_structHK.VentPosition.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.VentPosition(i), data_direction, data_size)
        Next
        For i = 0 To m_structHK.StepNo.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.StepNo(i), data_direction, data_size)
        Next
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        ' The literal 13 matches TOTAL_VENTS, one row per vent.
        m_intTableTotalRows = 13        ' total vents=total rows at the grid
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim j As CurtainsDevicesNew
        ' cntr is the 1-based device number passed to IsDeviceConnected, while min_cntr indexes
        ' the packed arrays and advances only for connected devices.
        Dim cntr As Short = 1
        Dim min_cntr As Byte = 0
        'First set Names for the rows in the grid
        For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Output) - 1
            dg_table(i, 0) = Language("PP_Curtain") & " " & i + 1
        Next
        For i = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Output) - 1
            ' Tunnel rows start right after the last curtain row, whose position is given by the
            ' group's maximum curtain count.
            dg_table(i + m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Output), 0) = Language("VentMode_Tunnel") & " " & i + 1
        Next
        ' Rows 10 to 12 have fixed labels whatever the device counts are.
        dg_table(10, 0) = Language("FirstVent")
        dg_table(11, 0) = Language("SecondVent")
        dg_table(12, 0) = Language("Sys_Param_Attic_Header")


        i = 0
        ' j runs from CurtainsDevicesNew.Curtain_1 up to 3, and the grid row i advances once per
        ' pass.
        For j = CurtainsDevicesNew.Curtain_1 To 3
            'check if this device exist in the current group
            If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", cntr, TypeOfIO.Output) = True Then
                ' Connected devices read consecutive slots, so if curtain 1 is absent and curtain
                ' 2 is connected, curtain 2's row reads slot 0.
                dg_table(i, 1) = m_structHK.VentTarget(min_cntr)
                ' The stored position is divided by 10 and shown without decimals; for example,
                ' 452 becomes 45.2, displayed as "45".
                dg_table(i, 2) = String.Format("{0:0}", m_structHK.VentPosition(min_cntr) / 10)
                dg_table(i, 3) = m_structHK.StepNo(min_cntr)
                min_cntr += 1
            Else
                'device is not installed in this group display ---
                dg_table(i, 1) = "---"
                dg_table(i, 2) = "---"
                ' An absent device still shows a step, taken from the slot whose index is the
                ' device's enum value rather than min_cntr.
                dg_table(i, 3) = m_structHK.StepNo(j)
            End If
            i += 1
            cntr += 1
        Next

        ' cntr is reset so that tunnel devices are numbered from 1, while min_cntr keeps counting
        ' on from the curtains.
        cntr = 1
        For j = CurtainsDevicesNew.Tunnel_Curtain_1 To 9
            'check if this device exist in the current group
            If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", cntr, TypeOfIO.Output) = True Then
                dg_table(i, 1) = m_structHK.VentTarget(min_cntr)
                dg_table(i, 2) = String.Format("{0:0}", m_structHK.VentPosition(min_cntr) / 10)
                dg_table(i, 3) = m_structHK.StepNo(min_cntr)
                min_cntr += 1
            Else
                'device is not installed in this group display ---
                dg_table(i, 1) = "---"
                dg_table(i, 2) = "---"
                dg_table(i, 3) = m_structHK.StepNo(j)
            End If
            i += 1
            cntr += 1
        Next
        ' The two inlet rows and the attic row have no target value.
        For i = 10 To 12
            dg_table(i, 1) = ""
        Next
        If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, TypeOfIO.Output) Then
            ' The inlets and the attic continue taking slots from min_cntr after the tunnels.
            dg_table(10, 2) = String.Format("{0:0}", m_structHK.VentPosition(min_cntr) / 10)
            dg_table(10, 3) = m_structHK.StepNo(min_cntr)
            min_cntr += 1
        Else
            dg_table(10, 2) = "---"
            ' An absent first inlet reads its step from fixed slot 10, and the second inlet from
            ' slot 11.
            dg_table(10, 3) = m_structHK.StepNo(10)
        End If
        If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, TypeOfIO.Output) Then
            dg_table(11, 2) = String.Format("{0:0}", m_structHK.VentPosition(min_cntr) / 10)
            dg_table(11, 3) = m_structHK.StepNo(min_cntr)
            min_cntr += 1
        Else
            dg_table(11, 2) = "---"
            dg_table(11, 3) = m_structHK.StepNo(11)
        End If
        If m_objDevicesGroupsManager.IsDeviceConnected("AtticOpen", 1, TypeOfIO.Output) Then
            dg_table(12, 2) = String.Format("{0:0}", m_structHK.VentPosition(min_cntr) / 10)
        Else
            dg_table(12, 2) = "---"
        End If
        ' The attic row never shows a step.
        dg_table(12, 3) = ""

        'if Natural Ventilation= 0 then the first column (Target) must be "---"
        If Me.m_enumNaturalVentilation <> YES_NO.YES Then
            For i = 0 To m_intTableTotalRows - 1
                dg_table(i, 1) = "---"
            Next
        End If

    End Sub
End Class
