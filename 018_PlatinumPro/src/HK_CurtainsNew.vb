' Turns up to 15 curtain, tunnel, inlet and attic vent readings into a read-only grid with target,
' position and step columns. InitializeTable allocates one record of three parallel Int16 arrays.
' CopyData moves every element between that record and conv_buf in the direction given.
' ConvertDataFromStructureToDataTable then lays the arrays out as fixed rows. Connected vents read
' consecutive array slots, so a vent's slot depends on how many connected vents come before it.
' InitializeTable must run before the other methods, because the arrays they read exist only after
' it.
Imports DalnoMex

Public Class HK_CurtainsNew
  Inherits cPlatinumProTable

  ''' <summary>
  ''' Holds the whole table as a single record; its arrays stay unallocated until InitializeTable
  ''' runs.
  ''' </summary>
  Protected m_structHK As HK_Curtain_Struct
  ''' <summary>
  ''' Element count of each array; InitializeTable passes it minus one because ReDim takes an upper
  ''' bound, not a length.
  ''' </summary>
  Protected Const TOTAL_VENTS As Byte = 15

  ''' <summary>
  ''' The three arrays are parallel: slot k's target, position and step are VentTarget(k),
  ''' VentPosition(k) and StepNo(k).
  ''' </summary>
  Protected Structure HK_Curtain_Struct

    Public VentTarget() As Int16
    Public VentPosition() As Int16
    Public StepNo() As Int16

    Public Sub New(ByVal TotalVent)

      ' ReDim takes the highest index, so TotalVent = 14 gives 15 elements in each array.
      ReDim VentTarget(TotalVent)
      ReDim VentPosition(TotalVent)
      ReDim StepNo(TotalVent)

    End Sub

  End Structure

  Public Sub New()

    m_intTableCommandID = 307
    m_boolReadTableSizeFromController = True

  End Sub    'New

  Public Overrides Sub InitializeTable(TablePreferncesSet As Object, _
                                       Optional RelatedObjects As List(Of Object) = Nothing)

    MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    m_structHK = New HK_Curtain_Struct(TOTAL_VENTS - 1)

    ' The size is measured from the allocated structure, so it follows the array lengths. Record
    ' size and total size are equal because the table is one record.
    struct_size = Utilities.sizeof(m_structHK)

    m_intRecordSize = struct_size
    m_intTotalTableDataSize = m_intRecordSize


  End Sub    'InitializeTable

  ''' <summary>
  ''' Column 0 holds the row label, 1 the target, 2 the position and 3 the step; the grid is
  ''' display-only.
  ''' </summary>
  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
    dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
    dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

    dg_display.TheDataGrid.ReadOnly = True
    dg_display.TheDataGrid.ColumnHeadersHeight = 27

    dg_display.TheDataGrid.Columns(1).HeaderText = Language("HK_CurtainTargetHeader")
    dg_display.TheDataGrid.Columns(2).HeaderText = Language("HK_CurtainPositionHeader")
    dg_display.TheDataGrid.Columns(3).HeaderText = Language("HK_CurtainStepHeader")
    dg_display.TheDataGrid.Columns(0).HeaderText = ""
    ' Position cells use no decimals, matching the strings built in
    ' ConvertDataFromStructureToDataTable.
    dg_display.ColumnFormat(2) = "{0:0}"


    Return True

  End Function    'PrepareGridForDisplay


  ''' <summary>
  ''' Converts in a fixed field order, the same for both directions: all 15 targets, then all 15
  ''' positions, then all 15 step numbers, with index starting at 1.
  ''' </summary>
  Public Overrides Sub CopyData(data_direction As DataDirection)

    Dim index As Integer

    index = 1

    For j As Integer = 0 To m_structHK.VentTarget.Length - 1
      Utilities.ElementConverterA(conv_buf, m_structHK.VentTarget(j), data_direction, index)

    Next

    For j As Integer = 0 To m_structHK.VentPosition.Length - 1
      Utilities.ElementConverterA(conv_buf, m_structHK.VentPosition(j), data_direction, index)

    Next

    For j As Integer = 0 To m_structHK.StepNo.Length - 1
      Utilities.ElementConverterA(conv_buf, m_structHK.StepNo(j), data_direction, index)

    Next

  End Sub

  ''' <summary>
  ''' One row per array slot (15) and four columns: label, target, position and step.
  ''' </summary>
  Public Overrides Sub SetRowsAndColsNum()
    m_intTableTotalColumns = 4
    m_intTableTotalRows = 15
  End Sub


  ''' <summary>
  ''' Rows start with curtains, then tunnels. Rows 10 to 13 hold the four inlets and row 14 holds
  ''' the attic.
  ''' </summary>
  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    Dim intLoopIndex As Integer

    Dim curtain As CurtainsDevicesNew
    Dim vent_number_in_group As Short = 1
    ' Counts connected vents only, and each connected vent takes the next array slot in row order.
    ' Example: if only curtains 1 and 3 and tunnel 1 are connected, they read slots 0, 1 and 2.
    Dim vent_number_in_controller As Byte = 0

    For intLoopIndex = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Relay) - 1
      dg_table(intLoopIndex, 0) = Language("PP_Curtain") & " " & intLoopIndex + 1
    Next

    ' Tunnel labels start at the row right after the last curtain row, offset by the curtain
    ' group's maximum size.
    For intLoopIndex = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Relay) - 1
      dg_table(intLoopIndex + m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Relay), 0) = Language("VentMode_Tunnel") & " " & intLoopIndex + 1
    Next

    dg_table(10, 0) = Language("FirstVent")
    dg_table(11, 0) = Language("SecondVent")
    dg_table(12, 0) = Language("ThirdVent")
    dg_table(13, 0) = Language("ForthVent")
    dg_table(14, 0) = Language("Sys_Param_Attic_Header")

    intLoopIndex = 0

    For curtain = CurtainsDevicesNew.Curtain_1 To CurtainsDevicesNew.Curtain_4

      ' vent_number_in_group is the 1-based device number within the CurtainOpen group and
      ' advances on every pass, connected or not.
      If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", vent_number_in_group, TypeOfIO.Relay) Then
        dg_table(intLoopIndex, 1) = m_structHK.VentTarget(vent_number_in_controller)
        ' Position is held in tenths and shown as a whole number, e.g. 473 becomes 47.3 and
        ' displays as "47".
        dg_table(intLoopIndex, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
        dg_table(intLoopIndex, 3) = m_structHK.StepNo(vent_number_in_controller)
        vent_number_in_controller += 1
      Else
        dg_table(intLoopIndex, 1) = "---"
        dg_table(intLoopIndex, 2) = "---"
        ' A disconnected vent's step number is read at the slot given by its enum value, not at
        ' the packed slot counter.
        dg_table(intLoopIndex, 3) = m_structHK.StepNo(curtain)
      End If

      intLoopIndex += 1
      vent_number_in_group += 1

    Next

    ' Group numbering restarts for the tunnel group while the slot counter keeps running, so
    ' tunnel slots follow the connected curtains.
    vent_number_in_group = 1

    For curtain = CurtainsDevicesNew.Tunnel_Curtain_1 To CurtainsDevicesNew.Tunnel_Curtain_6
      If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", vent_number_in_group, TypeOfIO.Relay) Then
        dg_table(intLoopIndex, 1) = m_structHK.VentTarget(vent_number_in_controller)
        dg_table(intLoopIndex, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
        dg_table(intLoopIndex, 3) = m_structHK.StepNo(vent_number_in_controller)
        vent_number_in_controller += 1
      Else
        dg_table(intLoopIndex, 1) = "---"
        dg_table(intLoopIndex, 2) = "---"
        dg_table(intLoopIndex, 3) = m_structHK.StepNo(curtain)
      End If

      intLoopIndex += 1
      vent_number_in_group += 1

    Next

    ' Inlet and attic rows have no target value.
    For intLoopIndex = 10 To 14
      dg_table(intLoopIndex, 1) = ""
    Next

    ' Each connected inlet, taken in order 1 to 4, uses the next packed slot after the connected
    ' curtains and tunnels.
    If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, TypeOfIO.Relay) Then
      dg_table(10, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
      dg_table(10, 3) = m_structHK.StepNo(vent_number_in_controller)
      vent_number_in_controller += 1
    Else
      dg_table(10, 2) = "---"
      dg_table(10, 3) = m_structHK.StepNo(CurtainsDevicesNew.Inlet1)
    End If

    If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, TypeOfIO.Relay) Then
      dg_table(11, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
      dg_table(11, 3) = m_structHK.StepNo(vent_number_in_controller)
      vent_number_in_controller += 1
    Else
      dg_table(11, 2) = "---"
      dg_table(11, 3) = m_structHK.StepNo(CurtainsDevicesNew.Inlet2)
    End If

    If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 3, TypeOfIO.Relay) Then
      dg_table(12, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
      dg_table(12, 3) = m_structHK.StepNo(vent_number_in_controller)
      vent_number_in_controller += 1
    Else
      dg_table(12, 2) = "---"
      dg_table(12, 3) = m_structHK.StepNo(CurtainsDevicesNew.Inlet3)
    End If

    If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 4, TypeOfIO.Relay) Then
      dg_table(13, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
      dg_table(13, 3) = m_structHK.StepNo(vent_number_in_controller)
      vent_number_in_controller += 1
    Else
      dg_table(13, 2) = "---"
      dg_table(13, 3) = m_structHK.StepNo(CurtainsDevicesNew.Inlet4)
    End If

    ' The attic shows only its position, it does not advance the slot counter, and its step cell
    ' is left blank.
    If m_objDevicesGroupsManager.IsDeviceConnected("AtticOpen", 1, TypeOfIO.Relay) Then
      dg_table(14, 2) = String.Format("{0:0}", m_structHK.VentPosition(vent_number_in_controller) / 10)
    Else
      dg_table(14, 2) = "---"
    End If
    dg_table(14, 3) = ""


    ' Runs last so it overrides the targets written above. The listed controller types never show
    ' targets, and other types show them only when natural ventilation is YES_.
    Select Case m_enumPlatinumType

      Case ControllerType.MARS_HC,
           ControllerType.MARS_HC_GL,
           ControllerType.VENUS_HC_VM,
           ControllerType.SATURN_HC10

        For intLoopIndex = 0 To m_intTableTotalRows - 1
          dg_table(intLoopIndex, 1) = "---"
        Next


      Case Else
        If m_enumNaturalVentilation <> YES_NO.YES_ Then
          For intLoopIndex = 0 To m_intTableTotalRows - 1
            dg_table(intLoopIndex, 1) = "---"
          Next
        End If


    End Select

  End Sub

End Class
