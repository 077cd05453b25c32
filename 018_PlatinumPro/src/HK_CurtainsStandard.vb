' Turns the inherited m_structHK vent arrays into a read-only grid whose layout depends on the
' memory version. From version 17 on, the grid has three columns (label, position, step) and 12
' rows. Below 17 it has four columns, with an empty target column, and 8 rows. SetRowsAndColsNum,
' PrepareGridForDisplay and ConvertDataFromStructureToDataTable each branch on the same
' m_intMemoryVersion >= 17 test, so they must change together. Unlike HK_CurtainsNew, each vent
' reads the array slot named by its enum value, whether connected or not.
Imports DalnoMex

Public Class HK_CurtainsStandard
  Inherits HK_CurtainsBase

  ''' <summary>
  ''' Passes the memory version to the base constructor; every layout switch below tests
  ''' m_intMemoryVersion.
  ''' </summary>
  Public Sub New(memory_version As Memory_Version)
    MyBase.New(memory_version)

    End Sub

  ''' <summary>
  ''' Version 17 and later drop the target column, so position moves to column 1 and step to column
  ''' 2.
  ''' </summary>
  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
    If m_intMemoryVersion >= 17 Then 'Different Headers and display
      dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
      dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
      dg_display.TheDataGrid.ReadOnly = True
      dg_display.TheDataGrid.ColumnHeadersHeight = 27
      dg_display.TheDataGrid.Columns(1).HeaderText = Language("HK_CurtainPositionHeader")
      dg_display.TheDataGrid.Columns(2).HeaderText = Language("HK_CurtainStepHeader")
      dg_display.TheDataGrid.Columns(0).HeaderText = ""
      dg_display.ColumnFormat(1) = "{0:0}"
    Else
      dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
      dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
      dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
      dg_display.TheDataGrid.ReadOnly = True
      dg_display.TheDataGrid.ColumnHeadersHeight = 27
      dg_display.TheDataGrid.Columns(1).HeaderText = Language("HK_CurtainTargetHeader")
      dg_display.TheDataGrid.Columns(2).HeaderText = Language("HK_CurtainPositionHeader")
      dg_display.TheDataGrid.Columns(3).HeaderText = Language("HK_CurtainStepHeader")
      dg_display.TheDataGrid.Columns(0).HeaderText = ""
      dg_display.ColumnFormat(2) = "{0:0}"
    End If

    Return True
  End Function

  ''' <summary>
  ''' Connection decides only whether a position shows as a number or "---". Step numbers are shown
  ''' for every curtain, tunnel and inlet row.
  ''' </summary>
  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    Dim intLoopIndex As Integer
    Dim curtain As CurtainsDevices
    Dim VentNumberInGroup As Short = 1

    For intLoopIndex = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("CurtainOpen", TypeOfIO.Relay) - 1
      dg_table(intLoopIndex, 0) = Language("PP_Curtain") & " " & intLoopIndex + 1
    Next

    ' Tunnel labels start at the row equal to the tunnel group's maximum size.
    For intLoopIndex = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Relay) - 1
      dg_table(intLoopIndex + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Relay), 0) = Language("VentMode_Tunnel") & " " & intLoopIndex + 1
    Next

    ' Version 17 layout: curtain rows, then tunnel rows, a blank spacer at row 8, inlets at rows 9
    ' and 10, and the attic at row 11.
    If (m_intMemoryVersion >= 17) Then
      dg_table(8, 0) = ""
      dg_table(9, 0) = Language("FirstVent")
      dg_table(10, 0) = Language("SecondVent")
      dg_table(11, 0) = Language("Sys_Param_Attic_Header")

      intLoopIndex = 0

      For curtain = CurtainsDevices.Curtain_1 To CurtainsDevices.Curtain_4

        If m_objDevicesGroupsManager.IsDeviceConnected("CurtainOpen", VentNumberInGroup, TypeOfIO.Relay) Then
          ' Position is held in tenths and shown as a whole number: 473 displays as "47".
          dg_table(intLoopIndex, 1) = String.Format("{0:0}", m_structHK.VentPosition(curtain) / 10)
        Else
          dg_table(intLoopIndex, 1) = "---"
        End If

        dg_table(intLoopIndex, 2) = m_structHK.StepNo(curtain)
        intLoopIndex += 1
        VentNumberInGroup += 1
      Next

      ' Group numbering restarts at 1 for the tunnel group.
      VentNumberInGroup = 1

      For curtain = CurtainsDevices.Tunnel_Curtain_1 To CurtainsDevices.Tunnel_Curtain_4

        If m_objDevicesGroupsManager.IsDeviceConnected("TunnelOpen", VentNumberInGroup, TypeOfIO.Relay) Then
          dg_table(intLoopIndex, 1) = String.Format("{0:0}", m_structHK.VentPosition(curtain) / 10)
        Else
          dg_table(intLoopIndex, 1) = "---"
        End If

        dg_table(intLoopIndex, 2) = m_structHK.StepNo(curtain)
        intLoopIndex += 1
        VentNumberInGroup += 1

      Next

      'Inlet and attic

      dg_table(8, 1) = ""
      dg_table(8, 2) = ""

      If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, TypeOfIO.Relay) Then
        dg_table(9, 1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet1) / 10)
      Else
        dg_table(9, 1) = "---"
      End If

      dg_table(9, 2) = m_structHK.StepNo(CurtainsDevices.Inlet1)

      If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, TypeOfIO.Relay) Then
        dg_table(10, 1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet2) / 10)
      Else
        dg_table(10, 1) = "---"
      End If

      dg_table(10, 2) = m_structHK.StepNo(CurtainsDevices.Inlet2)

      ' The attic position is shown without a connection check and has no step number.
      dg_table(11, 1) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Attic) / 10)
      dg_table(11, 2) = ""

    Else

      ' Older layout: these labels overwrite the rows from 0, so the first rows list tunnels only
      ' and no curtain rows appear.
      For intLoopIndex = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelOpen", TypeOfIO.Relay) - 1
        dg_table(intLoopIndex, 0) = Language("VentMode_Tunnel") & " " & intLoopIndex + 1
      Next

      dg_table(4, 0) = ""
      dg_table(5, 0) = Language("FirstVent")
      dg_table(6, 0) = Language("SecondVent")
      dg_table(7, 0) = Language("Sys_Param_Attic_Header")

      intLoopIndex = 0

      ' Only tunnel vents fill these rows; the target column stays empty and position sits in
      ' column 2.
      For curtain = CurtainsDevices.Tunnel_Curtain_1 To CurtainsDevices.Tunnel_Curtain_4
        dg_table(intLoopIndex, 1) = ""
        dg_table(intLoopIndex, 2) = String.Format("{0:0}", m_structHK.VentPosition(curtain) / 10)
        dg_table(intLoopIndex, 3) = m_structHK.StepNo(curtain)
        intLoopIndex += 1
      Next

      dg_table(4, 1, -1) = ""
      dg_table(4, 2, -1) = ""
      dg_table(4, 3, -1) = ""

      For intLoopIndex = 5 To 7
        dg_table(intLoopIndex, 1, -1) = ""

      Next

      dg_table(7, 3, -1) = ""

      ' Inlets 1 and 2 go to rows 5 and 6. The attic at row 7 is shown without a connection check.
      If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 1, TypeOfIO.Relay) Then
        dg_table(5, 2) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet1) / 10)
      Else
        dg_table(5, 2) = "---"
      End If

      dg_table(5, 3) = m_structHK.StepNo(CurtainsDevices.Inlet1)

      If m_objDevicesGroupsManager.IsDeviceConnected("InletOpen", 2, TypeOfIO.Relay) Then
        dg_table(6, 2) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Inlet2) / 10)
      Else
        dg_table(6, 2) = "---"
      End If

      dg_table(6, 3) = m_structHK.StepNo(CurtainsDevices.Inlet2)

      dg_table(7, 2) = String.Format("{0:0}", m_structHK.VentPosition(CurtainsDevices.Attic) / 10)

    End If

  End Sub

  ''' <summary>
  ''' These counts must cover the rows written in ConvertDataFromStructureToDataTable: up to row 11
  ''' for version 17 and later, up to row 7 otherwise.
  ''' </summary>
  Public Overrides Sub SetRowsAndColsNum()
    If m_intMemoryVersion >= 17 Then
      m_intTableTotalColumns = 3
      m_intTableTotalRows = 12
    Else
      m_intTableTotalColumns = 4
      m_intTableTotalRows = 8
    End If
  End Sub

End Class
