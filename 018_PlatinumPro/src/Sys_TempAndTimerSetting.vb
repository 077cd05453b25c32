' Shows temperature, timer, stir-fan, radiant, curtain and attic settings as one two-column grid,
' with labels in column 0 and values in column 1, backed by separate related table objects.
' InitializeTable picks those objects out by runtime type name and builds the fan and
' temperature-source lists. The grid methods then lay out, fill and read back the rows, and
' TransmitData copies and sends each object. Five methods split MemoryVersion into the same four
' groups (1–16, 17, 18–23, all others), so a row or target changed in one must change in all.
' InitializeTable has to run first, because the rest read what it fills.
Imports DalnoMex

''' <summary>
''' Inherits Sys_RadiantHeaters, yet each radiant value shown or edited here is read from or written
''' to m_objSysRadiantHeaters, the related object found in InitializeTable, rather than this
''' instance's inherited state.
''' </summary>
Public Class Sys_TempAndTimerSetting
    Inherits Sys_RadiantHeaters

    ''' <summary>
    ''' Related radiant-heater table. The grid methods read and write it in every version, but
    ''' TransmitData copies and sends it in every group except 1–16.
    ''' </summary>
    Private m_objSysRadiantHeaters As Sys_RadiantHeaters
    ''' <summary>
    ''' Related ventilation-levels table; it supplies the tunnel exit delay in row 2 in every
    ''' version and is copied and sent in each TransmitData group.
    ''' </summary>
    Private m_objSysVentilationLevels As Sys_VentilationLevels
    ''' <summary>
    ''' Related stir-fan table; its m_structSetStirFan fields fill rows 5 to 8 in every layout.
    ''' </summary>
    Private m_objSysStirFan As Sys_StirFan
    ''' <summary>
    ''' Related temperature-curve table; its m_structSysTempCurve holds Min_Tun_Fan_On (row 1) and
    ''' Non_Brood_diff (row 3), and it is transmitted last in every group.
    ''' </summary>
    Private m_objSysTemperatureCurve As Sys_TemperatureCurve
    ''' <summary>
    ''' Related standard-curtain table, used for rows 13 to 15 in every group except 1–16, which has
    ''' no curtain section and never looks this type up.
    ''' </summary>
    Private m_objSysSTD_Curtain As Sys_STD_Curtain
    ''' <summary>
    ''' Attic source for versions 1–16 only, shown in rows 13 to 17.
    ''' </summary>
    Private m_objSysVentAndCurtainLevels As Sys_VentAndCurtainLevels
    ''' <summary>
    ''' Attic source for version 17 only, shown in rows 17 to 21.
    ''' </summary>
    Private m_objSysVentAndCurtainLevelsNew As Sys_VentAndCurtainLevelsNew
    ''' <summary>
    ''' Attic and temperature-source object for versions 18–23, shown in rows 17 to 22.
    ''' </summary>
    Private m_objSysVentAndCurtainLevelsTableVer5 As Sys_VentAndCurtainLevelsTableVer5
    ''' <summary>
    ''' Attic and temperature-source object for every version outside 1–23, shown in rows 17 to 22.
    ''' </summary>
    Private m_objSysVentAndCurtainLevelsTableVer7 As Sys_VentAndCurtainLevelsTableVer7
    ''' <summary>
    ''' Maps device ID to display text for the attic stop-fan combo; InitializeTable fills it with
    ''' the none entry first, then tunnel fans, then exhaust fans. PrepareGridForDisplay lists the
    ''' combo items by walking Keys by position, and UpdateStruct turns the chosen position back
    ''' into a key the same way, so both depend on the enumeration order being the same at the two
    ''' calls.
    ''' </summary>
    Private m_listFans As New Dictionary(Of Integer, String) ' Dictionary <Device ID, Device Name (+number)>
    ''' <summary>
    ''' Temperature-source choices. After InitializeTable, index 0 is the average text and index 1
    ''' the attic text, and the stored TempChoice value is used directly as an index into this list.
    ''' </summary>
    Private m_strListTempChoice As New List(Of String)


    ''' <summary>
    ''' Collects the related objects this version needs, then rebuilds both choice lists. Matching
    ''' is by exact runtime type name, so a subclass with another name is skipped, and if the list
    ''' holds two objects of one type the later one wins. A type the version needs but the list
    ''' lacks leaves its field Nothing, or as set by an earlier call, since the fields are never
    ''' cleared. The other methods use these fields without a check and would throw
    ''' NullReferenceException.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Device IDs of the tunnel fan and exhaust fan output groups, each copied into a new list
        ' before the display names are built.
        Dim iFans, iExh As List(Of Integer)

        ' Base initialization runs before the scan below reads _RelatedObjects and MemoryVersion.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Each branch looks up only the types its layout uses; for example, version 20 takes
        ' Sys_VentAndCurtainLevelsTableVer5 and ignores Sys_VentAndCurtainLevelsTableVer7 even if
        ' one is present. Case Else catches any value not in 1–23.
        Select Case MemoryVersion
            Case 1 To 16
                ' Walks every related object and assigns it by runtime type name; types this
                ' branch does not name, such as Sys_STD_Curtain for these versions, are ignored.
                For i As Integer = 0 To _RelatedObjects.Count - 1
                    Select Case _RelatedObjects(i).GetType().Name
                        Case "Sys_VentilationLevels"
                            m_objSysVentilationLevels = _RelatedObjects(i)
                        Case "Sys_TemperatureCurve"
                            m_objSysTemperatureCurve = _RelatedObjects(i)
                        Case "Sys_StirFan"
                            m_objSysStirFan = _RelatedObjects(i)
                        Case "Sys_VentAndCurtainLevels"
                            m_objSysVentAndCurtainLevels = _RelatedObjects(i)
                        Case "Sys_RadiantHeaters"
                            m_objSysRadiantHeaters = _RelatedObjects(i)
                    End Select
                Next
            ' Version 17 drops the first attic object and adds the standard curtain and the New
            ' attic object.
            Case 17
                For i As Integer = 0 To _RelatedObjects.Count - 1
                    Select Case _RelatedObjects(i).GetType().Name
                        Case "Sys_TemperatureCurve"
                            m_objSysTemperatureCurve = _RelatedObjects(i)
                        Case "Sys_StirFan"
                            m_objSysStirFan = _RelatedObjects(i)
                        Case "Sys_RadiantHeaters"
                            m_objSysRadiantHeaters = _RelatedObjects(i)
                        Case "Sys_VentilationLevels"
                            m_objSysVentilationLevels = _RelatedObjects(i)
                        Case "Sys_STD_Curtain"
                            m_objSysSTD_Curtain = _RelatedObjects(i)
                        Case "Sys_VentAndCurtainLevelsNew"
                            m_objSysVentAndCurtainLevelsNew = _RelatedObjects(i)
                    End Select
                Next
            ' Versions 18 to 23 use the TableVer5 attic object, which also carries TempChoice.
            Case 18 To 23
                For i As Integer = 0 To _RelatedObjects.Count - 1
                    Select Case _RelatedObjects(i).GetType().Name
                        Case "Sys_TemperatureCurve"
                            m_objSysTemperatureCurve = _RelatedObjects(i)
                        Case "Sys_StirFan"
                            m_objSysStirFan = _RelatedObjects(i)
                        Case "Sys_RadiantHeaters"
                            m_objSysRadiantHeaters = _RelatedObjects(i)
                        Case "Sys_VentilationLevels"
                            m_objSysVentilationLevels = _RelatedObjects(i)
                        Case "Sys_STD_Curtain"
                            m_objSysSTD_Curtain = _RelatedObjects(i)
                        Case "Sys_VentAndCurtainLevelsTableVer5"
                            m_objSysVentAndCurtainLevelsTableVer5 = _RelatedObjects(i)
                    End Select
                Next
            ' Any version outside 1–23 uses the TableVer7 attic object.
            Case Else
                For i As Integer = 0 To _RelatedObjects.Count - 1
                    Select Case _RelatedObjects(i).GetType().Name
                        Case "Sys_TemperatureCurve"
                            m_objSysTemperatureCurve = _RelatedObjects(i)
                        Case "Sys_StirFan"
                            m_objSysStirFan = _RelatedObjects(i)
                        Case "Sys_RadiantHeaters"
                            m_objSysRadiantHeaters = _RelatedObjects(i)
                        Case "Sys_VentilationLevels"
                            m_objSysVentilationLevels = _RelatedObjects(i)
                        Case "Sys_STD_Curtain"
                            m_objSysSTD_Curtain = _RelatedObjects(i)
                        Case "Sys_VentAndCurtainLevelsTableVer7"
                            m_objSysVentAndCurtainLevelsTableVer7 = _RelatedObjects(i)
                    End Select
                Next
        End Select

        ' Clearing first lets InitializeTable run again: Dictionary.Add throws ArgumentException
        ' on a key already present, so re-adding NONE_DEVICE_ID would fail without this.
        m_listFans.Clear()
        ' The none entry goes in first so it sits at position 0; choosing position 0 in the combo
        ' stores NONE_DEVICE_ID as the stop fan.
        m_listFans.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language("PP_NONE"))

        ' Cleared and refilled so that repeated initialization keeps exactly two entries, in the
        ' order the stored TempChoice index expects: 0 average, 1 attic.
        m_strListTempChoice.Clear()
        m_strListTempChoice.AddRange({Language("PP_AVG"), Language("PP_ATTIC")})

        ' Tunnel Fans and Exhausts
        iFans = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Output, True))
        ' Each tunnel fan output is added under the group's display name, a space and its device
        ' number; for example, device number 3 gives the group name followed by " 3". An ID equal
        ' to NONE_DEVICE_ID or already present would make Add throw.
        For dev_id As Integer = 0 To iFans.Count - 1
            m_listFans.Add(iFans(dev_id), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.ALL) & " " & m_objDevicesGroupsManager.DeviceNumber(iFans(dev_id)))
        Next
        ' Exhaust fans are appended after all tunnel fans, so with 4 tunnel fans the first exhaust
        ' fan sits at position 5, since position 0 is none. An ID found in both groups would make
        ' Add throw ArgumentException.
        iExh = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.Output, True))
        For dev_id As Integer = 0 To iExh.Count - 1
            m_listFans.Add(iExh(dev_id), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.ALL) & " " & m_objDevicesGroupsManager.DeviceNumber(iExh(dev_id)))
        Next
    End Sub

    ''' <summary>
    ''' Transmit this table's data to the device
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' The base transmit result is not checked; only the related objects' transmits decide the
        ' return value.
        MyBase.TransmitData(Primery, offset)
        ' In each group, every object is first copied toward the device with CopyData, and then
        ' all are transmitted in a fixed order. The first failure returns False at once, leaving
        ' later objects copied but not sent. Each transmit gets the same Primery and offset.
        Select Case MemoryVersion
            ' Versions 1–16 copy and send four objects and touch neither the radiant object nor
            ' the standard curtain.
            Case 1 To 16
                m_objSysVentilationLevels.CopyData(DataDirection.WindowsToDevice)
                m_objSysStirFan.CopyData(DataDirection.WindowsToDevice)
                m_objSysTemperatureCurve.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentAndCurtainLevels.CopyData(DataDirection.WindowsToDevice)

                ' Transmit order for this group is ventilation levels, stir fan, attic levels,
                ' then temperature curve; a False from any of them stops the rest.
                If Not m_objSysVentilationLevels.TransmitData(Primery, offset) Then Return False
                If Not m_objSysStirFan.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentAndCurtainLevels.TransmitData(Primery, offset) Then Return False
                If Not m_objSysTemperatureCurve.TransmitData(Primery, offset) Then Return False


            ' Version 17 copies and sends six objects.
            Case 17
                m_objSysRadiantHeaters.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentilationLevels.CopyData(DataDirection.WindowsToDevice)
                m_objSysStirFan.CopyData(DataDirection.WindowsToDevice)
                m_objSysTemperatureCurve.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentAndCurtainLevelsNew.CopyData(DataDirection.WindowsToDevice)
                m_objSysSTD_Curtain.CopyData(DataDirection.WindowsToDevice)

                ' Order: radiant first, then ventilation levels, stir fan, attic object and
                ' standard curtain, with the temperature curve last.
                If Not m_objSysRadiantHeaters.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentilationLevels.TransmitData(Primery, offset) Then Return False
                If Not m_objSysStirFan.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentAndCurtainLevelsNew.TransmitData(Primery, offset) Then Return False
                If Not m_objSysSTD_Curtain.TransmitData(Primery, offset) Then Return False
                If Not m_objSysTemperatureCurve.TransmitData(Primery, offset) Then Return False


            ' Same order as version 17, with the TableVer5 attic object in place of the New one.
            Case 18 To 23
                m_objSysRadiantHeaters.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentilationLevels.CopyData(DataDirection.WindowsToDevice)
                m_objSysStirFan.CopyData(DataDirection.WindowsToDevice)
                m_objSysTemperatureCurve.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentAndCurtainLevelsTableVer5.CopyData(DataDirection.WindowsToDevice)
                m_objSysSTD_Curtain.CopyData(DataDirection.WindowsToDevice)

                If Not m_objSysRadiantHeaters.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentilationLevels.TransmitData(Primery, offset) Then Return False
                If Not m_objSysStirFan.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentAndCurtainLevelsTableVer5.TransmitData(Primery, offset) Then Return False
                If Not m_objSysSTD_Curtain.TransmitData(Primery, offset) Then Return False
                If Not m_objSysTemperatureCurve.TransmitData(Primery, offset) Then Return False

            ' Same order again, with the TableVer7 attic object.
            Case Else
                m_objSysRadiantHeaters.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentilationLevels.CopyData(DataDirection.WindowsToDevice)
                m_objSysStirFan.CopyData(DataDirection.WindowsToDevice)
                m_objSysTemperatureCurve.CopyData(DataDirection.WindowsToDevice)
                m_objSysVentAndCurtainLevelsTableVer7.CopyData(DataDirection.WindowsToDevice)
                m_objSysSTD_Curtain.CopyData(DataDirection.WindowsToDevice)

                If Not m_objSysRadiantHeaters.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentilationLevels.TransmitData(Primery, offset) Then Return False
                If Not m_objSysStirFan.TransmitData(Primery, offset) Then Return False
                If Not m_objSysVentAndCurtainLevelsTableVer7.TransmitData(Primery, offset) Then Return False
                If Not m_objSysSTD_Curtain.TransmitData(Primery, offset) Then Return False
                If Not m_objSysTemperatureCurve.TransmitData(Primery, offset) Then Return False

        End Select
        ' Reached only when every transmit in the chosen group returned True.
        Return True
    End Function

    ''' <summary>
    ''' Set data grid view columns cell types and other options
    ''' </summary>
    ''' <param name="dg_display">Data grid view object</param>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds the row labels, left aligned and read-only, so only the centred values in
        ' column 1 can be edited.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True     ' First column of the table are headers

        ' Combo cells are created and then given their items. The item order fixes the value each
        ' position stands for, which ConvertDataFromStructureToDataTable and UpdateStruct both
        ' depend on.
        Select Case MemoryVersion
            Case 1 To 16
                ' In versions 1–16, row 7 holds the stop/continue choice and row 17 the attic stop
                ' fan.
                dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(17, 1) = New DataGridViewComboBoxCell

                ' Items go in flag order, so position 0 means stop and position 1 means continue.
                ' ConvertDataFromStructureToDataTable shows flag 1 with this same Language key
                ' ending in 1.
                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run0") ' 0 = Stop
                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run1") ' 1 = Continue

                ' Adds every fan name in m_listFans key order. The upper bound goes through CByte,
                ' so the list must hold 1 to 256 entries. With none plus 4 tunnel and 2 exhaust
                ' fans, i runs from 0 to 6. An empty list, before InitializeTable has run, gives
                ' CByte(-1), which throws OverflowException.
                For i As Byte = 0 To CByte(m_listFans.Count - 1)
                    dg_display.ComboCellList(17, 1) = m_listFans(m_listFans.Keys(i))
                Next

                dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(17, 1) = New DataGridViewComboBoxCell

                ' Rows 0, 4, 9 and 12 are section headings; their value cells are set to an empty
                ' string when the grid is filled.
                dg_display.SetRowAsHeader(0, 0)
                ' As .NET format strings, {0:0} shows a whole number with any fraction rounded, so
                ' 7.6 shows as 8, and {0:0.0} keeps one decimal, so 23.46 shows as 23.5.
                dg_display.CellFormat(1, 1) = "{0:0}"     'Min_Tun_Fan_On
                dg_display.CellFormat(2, 1) = "{0:0}"      'Tunnel_Exit_Delay
                dg_display.CellFormat(3, 1) = "{0:0.0}"     'Non_Brood_diff

                ' Row 4 heads the stir fan section; rows 5, 6 and 8 are plain numbers, while row 7
                ' is the combo set up above.
                dg_display.SetRowAsHeader(4, 0)
                dg_display.CellFormat(5, 1) = "{0:0}"       'DelayTime
                dg_display.CellFormat(6, 1) = "{0:0}"       'Duration
                dg_display.CellFormat(8, 1) = "{0:0}"       'Output

                dg_display.CellFormat(10, 1) = "{0:0.0}"    'High_Rad_Diff_ForStandard
                dg_display.SetRowAsHeader(9, 0)


                dg_display.CellFormat(11, 1) = "{0:0}"    'Ignition_Rad_Time
                dg_display.SetRowAsHeader(12, 0)
                dg_display.CellFormat(13, 1) = "{0:0.0}"    'AtticMinTemp_STD
                dg_display.CellFormat(14, 1) = "{0:0.0}"    'AtticMaxTemp_STD
                ' As a .NET numeric pattern, {0:00:00} pads to four digits and puts a colon after
                ' the first two, so 930 shows as 09:30.
                dg_display.CellFormat(15, 1) = "{0:00:00}"    'Attic_From_Time_STD
                dg_display.CellFormat(16, 1) = "{0:00:00}"    'Attic_To_Time_STD

            ' Version 17 inserts a curtain section at rows 12–15, which pushes the attic rows down
            ' by four, so the stop-fan combo moves from row 17 to row 21.
            Case 17
                dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(21, 1) = New DataGridViewComboBoxCell


                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run0") ' 0 = Stop
                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run1") ' 1 = Continue

                ' Same fan list as in versions 1–16, now at row 21, with positions still following
                ' m_listFans key order.
                For i As Byte = 0 To CByte(m_listFans.Count - 1)
                    dg_display.ComboCellList(21, 1) = m_listFans(m_listFans.Keys(i))
                Next

                ' Version 17 headings are rows 0, 4, 9, 12 and 16: timer, stir fan, radiant,
                ' curtain and attic.
                dg_display.SetRowAsHeader(0, 0)
                dg_display.CellFormat(1, 1) = "{0:0}"     'Min_Tun_Fan_On
                dg_display.CellFormat(2, 1) = "{0:0}"      'Tunnel_Exit_Delay
                dg_display.CellFormat(3, 1) = "{0:0.0}"     'Non_Brood_diff

                dg_display.SetRowAsHeader(4, 0)
                dg_display.CellFormat(5, 1) = "{0:0}"       'DelayTime
                dg_display.CellFormat(6, 1) = "{0:0}"       'Duration
                dg_display.CellFormat(8, 1) = "{0:0}"       'Output

                dg_display.SetRowAsHeader(9, 0)
                dg_display.CellFormat(10, 1) = "{0:0.0}"    'High_Rad_Diff_ForStandard
                dg_display.CellFormat(11, 1) = "{0:0}"    'Ignition_Rad_Time
                dg_display.SetRowAsHeader(12, 0)
                ' Curtain rows show whole numbers.
                dg_display.CellFormat(13, 1) = "{0:0}"    'MinPosition
                dg_display.CellFormat(14, 1) = "{0:0}"    'StepsDelay
                dg_display.CellFormat(15, 1) = "{0:0}"    'StepSizePercent
                dg_display.SetRowAsHeader(16, 0)
                dg_display.CellFormat(17, 1) = "{0:0.0}"    'Attic_Min_Temp_STD
                dg_display.CellFormat(18, 1) = "{0:0.0}"    'Attic_Max_Temp_STD
                dg_display.CellFormat(19, 1) = "{0:00:00}"    'Attic_From_Time_STD
                dg_display.CellFormat(20, 1) = "{0:00:00}"    'Attic_To_Time_STD

            ' Versions 18–23 take the version 17 layout and add row 22, a combo of temperature
            ' sources.
            Case 18 To 23
                dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(21, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(22, 1) = New DataGridViewComboBoxCell


                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run0") ' 0 = Stop
                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run1") ' 1 = Continue

                dg_display.SetRowAsHeader(0, 0)
                dg_display.CellFormat(1, 1) = "{0:0}"     'Min_Tun_Fan_On
                dg_display.CellFormat(2, 1) = "{0:0}"      'Tunnel_Exit_Delay
                dg_display.CellFormat(3, 1) = "{0:0.0}"     'Non_Brood_diff

                dg_display.SetRowAsHeader(4, 0)
                dg_display.CellFormat(5, 1) = "{0:0}"       'DelayTime
                dg_display.CellFormat(8, 1) = "{0:0}"       'Output

                dg_display.SetRowAsHeader(9, 0)
                dg_display.CellFormat(10, 1) = "{0:0.0}"    'High_Rad_Diff_ForStandard
                dg_display.CellFormat(11, 1) = "{0:0}"    'Ignition_Rad_Time
                dg_display.SetRowAsHeader(12, 0)
                dg_display.CellFormat(13, 1) = "{0:0}"    'MinPosition
                dg_display.CellFormat(14, 1) = "{0:0}"    'StepsDelay
                dg_display.CellFormat(15, 1) = "{0:0}"    'StepSizePercent
                dg_display.SetRowAsHeader(16, 0)
                dg_display.CellFormat(17, 1) = "{0:0.0}"    'Attic_Min_Temp_STD
                dg_display.CellFormat(18, 1) = "{0:0.0}"    'Attic_Max_Temp_STD
                dg_display.CellFormat(19, 1) = "{0:00:00}"    'Attic_From_Time_STD
                dg_display.CellFormat(20, 1) = "{0:00:00}"    'Attic_To_Time_STD

                ' The fan combo items are added after the formats here; positions still follow
                ' m_listFans key order, with none at 0.
                For i As Byte = 0 To CByte(m_listFans.Count - 1)
                    dg_display.ComboCellList(21, 1) = m_listFans(m_listFans.Keys(i))
                Next
                ' Two items, 0 average and 1 attic, so the combo position equals the TempChoice
                ' value that UpdateStruct stores.
                For i As Byte = 0 To CByte(m_strListTempChoice.Count - 1)
                    dg_display.ComboCellList(22, 1) = m_strListTempChoice(i)
                Next

            ' Layout for versions outside 1–23: like 18–23, except that row 6 also becomes a
            ' two-item off/on combo.
            Case Else
                dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(21, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(22, 1) = New DataGridViewComboBoxCell


                ' Position 0 is the off text and position 1 the on text.
                ' ConvertDataFromStructureToDataTable picks the key by appending the stir fan
                ' Duration, and UpdateStruct stores the chosen position back into Duration.
                dg_display.ComboCellList(6, 1) = Language("HK_FeedScaleOffOn0")
                dg_display.ComboCellList(6, 1) = Language("HK_FeedScaleOffOn1")
                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run0") ' 0 = Stop
                dg_display.ComboCellList(7, 1) = Language("PP_Stop_Run1") ' 1 = Continue

                dg_display.SetRowAsHeader(0, 0)
                dg_display.CellFormat(1, 1) = "{0:0}"     'Min_Tun_Fan_On
                dg_display.CellFormat(2, 1) = "{0:0}"      'Tunnel_Exit_Delay
                dg_display.CellFormat(3, 1) = "{0:0.0}"     'Non_Brood_diff

                dg_display.SetRowAsHeader(4, 0)
                dg_display.CellFormat(5, 1) = "{0:0}"       'DelayTime
                dg_display.CellFormat(6, 1) = "{0:0}"       'Duration
                dg_display.CellFormat(8, 1) = "{0:0}"       'Output

                dg_display.SetRowAsHeader(9, 0)
                dg_display.CellFormat(10, 1) = "{0:0.0}"    'High_Rad_Diff_ForStandard
                dg_display.CellFormat(11, 1) = "{0:0}"    'Ignition_Rad_Time
                dg_display.SetRowAsHeader(12, 0)
                dg_display.CellFormat(13, 1) = "{0:0}"    'MinPosition
                dg_display.CellFormat(14, 1) = "{0:0}"    'StepsDelay
                dg_display.CellFormat(15, 1) = "{0:0}"    'StepSizePercent
                dg_display.SetRowAsHeader(16, 0)
                dg_display.CellFormat(17, 1) = "{0:0.0}"    'Attic_Min_Temp_STD
                dg_display.CellFormat(18, 1) = "{0:0.0}"    'Attic_Max_Temp_STD
                dg_display.CellFormat(19, 1) = "{0:00:00}"    'Attic_From_Time_STD
                dg_display.CellFormat(20, 1) = "{0:00:00}"    'Attic_To_Time_STD

                For i As Byte = 0 To CByte(m_listFans.Count - 1)
                    dg_display.ComboCellList(21, 1) = m_listFans(m_listFans.Keys(i))
                Next
                For i As Byte = 0 To CByte(m_strListTempChoice.Count - 1)
                    dg_display.ComboCellList(22, 1) = m_strListTempChoice(i)
                Next

        End Select
        ' Every branch ends here and returns True.
        Return True
    End Function

    ''' <summary>
    ''' The column count is fixed at 2, for label and value. The row count is one more than the last
    ''' row index written in ConvertDataFromStructureToDataTable.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2

        Select Case MemoryVersion
            Case 1 To 16
                ' Rows 0 to 17.
                m_intTableTotalRows = 18
            Case 17
                ' Rows 0 to 21.
                m_intTableTotalRows = 22
            Case Else
                ' Rows 0 to 22. This branch covers versions 18–23 and every other version not
                ' matched above; both use row 22 for the temperature source.
                m_intTableTotalRows = 23
        End Select
    End Sub

    ''' <summary>
    ''' Fills column 0 with Language texts and column 1 with values read from the related objects.
    ''' The display helpers are paired with the ones UpdateStruct uses: DiffToView with
    ''' DiffToTransmit, TempToView with TempToTransmit, and FromNumToTime with FromTimeToNum.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The condition is the constant True, so this block runs on every call.
        If True Then
            ' Rows 0–3 get these labels for every version before the switch; each branch then
            ' writes the same labels again.
            dg_table.Item(0, 0, -1) = Language("Sys_Param_Temp_And_Timer_Header")                                  'Temperature And Timer
            dg_table.Item(1, 0, -1) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")                               'Min_Tun_Fan_On ()
            dg_table.Item(2, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")                           'Tunnel_Exit_Delay()
            dg_table.Item(3, 0, -1) = Language("Sys_TempCurve_Struct.Non_Brood_diff")                               'Non_Brood_diff()

            Select Case MemoryVersion
                Case 1 To 16
                    dg_table.Item(0, 0, -1) = Language("Sys_Param_Temp_And_Timer_Header")                      ' Temperature And Timer
                    dg_table.Item(1, 0, -1) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")                  ' Min_Tun_Fan_On 
                    dg_table.Item(2, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")              ' Tunnel_Exit_Delay()
                    dg_table.Item(3, 0, -1) = Language("Sys_TempCurve_Struct.Non_Brood_diff")                   ' Non_Brood_diff()

                    dg_table.Item(4, 0, -1) = Language("Sys_Param_Stir_Fan_Header")                             ' Stir Fan
                    dg_table.Item(5, 0, -1) = Language("Sys_StirFan_Struct.DelayTime")                          ' DelayTime
                    dg_table.Item(6, 0, -1) = Language("Sys_StirFan_Struct.Duration")                           ' Duration(Hours*100+min) duration delay
                    dg_table.Item(7, 0, -1) = Language("Sys_StirFan_Struct.Output")                             ' Output
                    dg_table.Item(8, 0, -1) = Language("Sys_StirFan_Struct.StopContFlag")                       '' StopContFlag (Stop-0 or Continue-1)

                    dg_table.Item(9, 0, -1) = Language("Sys_Param_Radiant_Header")                                      ' RADIANT()
                    dg_table.Item(10, 0, -1) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")          ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 0, -1) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")                 ' Ignition_Rad_Time
                    ' In versions 1–16, the attic section follows the radiant rows directly at row
                    ' 12, with no curtain section.
                    dg_table.Item(12, 0, -1) = Language("Sys_Param_Attic_Header")                                              ' Attic Ventilation()
                    dg_table.Item(13, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")                          ' AtticMinTemp_STD()
                    dg_table.Item(14, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")                           ' AtticMaxTemp_STD()
                    dg_table.Item(15, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")                        ' Attic_From_Time_STD()
                    dg_table.Item(16, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")                          ' Attic_To_Time_STD()
                    dg_table.Item(17, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")                         ' Attic_Stop_Fan_STD() 

                    ' Heading rows carry an empty value cell.
                    dg_table.Item(0, 1, -1) = ""
                    dg_table.Item(1, 1, -1) = m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On             ' Min_Tun_Fan_On
                    dg_table.Item(2, 1, -1) = m_objSysVentilationLevels.TunnelExitDelay                                         ' Tunnel_Exit_Delay
                    ' Non_Brood_diff is shown through DiffToView, and UpdateStruct converts the
                    ' edited cell back with DiffToTransmit.
                    dg_table.Item(3, 1, -1) = DiffToView(m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff)          ' Non_Brood_diff

                    dg_table.Item(4, 1, -1) = ""
                    dg_table.Item(5, 1, -1) = m_objSysStirFan.m_structSetStirFan.DelayTime                                  ' DelayTime
                    dg_table.Item(6, 1, -1) = m_objSysStirFan.m_structSetStirFan.Duration                                   ' Duration
                    ' Builds the Language key from the flag; for example, StopContFlag 1 gives
                    ' PP_Stop_Run1, the second item of the row 7 combo.
                    dg_table.Item(7, 1, -1) = Language("PP_Stop_Run" & m_objSysStirFan.m_structSetStirFan.StopContFlag)     ' StopContFlag
                    dg_table.Item(8, 1, -1) = m_objSysStirFan.m_structSetStirFan.Output                                     ' Output

                    dg_table.Item(9, 1, -1) = ""
                    dg_table.Item(10, 1, -1) = DiffToView(m_objSysRadiantHeaters.High_Rad_Diff)                         ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 1, -1) = m_objSysRadiantHeaters.Ignition_Rad_Time                                 ' Ignition_Rad_Time


                    ' Attic
                    dg_table.Item(12, 1, -1) = ""
                    ' Attic temperatures go through TempToView here and TempToTransmit in
                    ' UpdateStruct; the attic times go through FromNumToTime here and
                    ' FromTimeToNum there.
                    dg_table.Item(13, 1, -1) = TempToView(m_objSysVentAndCurtainLevels.AtticMinTemp, False)                   ' AtticMinTemp_STD
                    dg_table.Item(14, 1, -1) = TempToView(m_objSysVentAndCurtainLevels.AtticMaxTemp, False)                   ' AtticMaxTemp_STD
                    dg_table.Item(15, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevels.AtticFromTime)             ' Attic_From_Time_STD
                    dg_table.Item(16, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevels.AtticToTime)               ' Attic_To_Time_STD
                    ' When the stored ID is not among the listed fans, the none entry is shown.
                    dg_table.Item(17, 1, -1) = If(m_listFans.ContainsKey(m_objSysVentAndCurtainLevels.AtticStopFanNew), m_listFans.Item(m_objSysVentAndCurtainLevels.AtticStopFanNew), m_listFans.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID))                                     ' Attic_Stop_Fan_STD

                ' Version 17 layout: rows 12–15 become the curtain section and the attic block
                ' moves to rows 16–21.
                Case 17
                    dg_table.Item(0, 0, -1) = Language("Sys_Param_Temp_And_Timer_Header")                      ' Temperature And Timer
                    dg_table.Item(1, 0, -1) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")                   ' Min_Tun_Fan_On 
                    dg_table.Item(2, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")              ' Tunnel_Exit_Delay()
                    dg_table.Item(3, 0, -1) = Language("Sys_TempCurve_Struct.Non_Brood_diff")                   ' Non_Brood_diff()

                    dg_table.Item(4, 0, -1) = Language("Sys_Param_Stir_Fan_Header")                             ' Stir Fan
                    dg_table.Item(5, 0, -1) = Language("Sys_StirFan_Struct.DelayTime")                          ' DelayTime
                    dg_table.Item(6, 0, -1) = Language("Sys_StirFan_Struct.Duration")                           ' Duration(Hours*100+min) duration delay
                    dg_table.Item(7, 0, -1) = Language("Sys_StirFan_Struct.Output")                             ' Output
                    dg_table.Item(8, 0, -1) = Language("Sys_StirFan_Struct.StopContFlag")                       '' StopContFlag (Stop-0 or Continue-1)

                    dg_table.Item(9, 0, -1) = Language("Sys_Param_Radiant_Header")                                      ' RADIANT()
                    dg_table.Item(10, 0, -1) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")          ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 0, -1) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")                 ' Ignition_Rad_Time

                    ' Vent
                    dg_table.Item(12, 0, -1) = Language("Sys_Param_Curtain_Header")                                     '  Curtain
                    ' Curtain labels use Language keys named after the curtain structure's fields.
                    dg_table.Item(13, 0, -1) = Language("m_structCurtain.MinPosition")                                  ' MinPosition 
                    dg_table.Item(14, 0, -1) = Language("m_structCurtain.StepsDelay")                                   '  StepsDelay
                    dg_table.Item(15, 0, -1) = Language("m_structCurtain.StepSizePercent")                              '  StepSizePercent
                    ' Attic
                    dg_table.Item(16, 0, -1) = Language("Sys_Param_Attic_Header")                                               ' Attic Ventilation()
                    dg_table.Item(17, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")                          ' AtticMinTemp_STD()
                    dg_table.Item(18, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")                           ' AtticMaxTemp_STD()
                    dg_table.Item(19, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")                        ' Attic_From_Time_STD()
                    dg_table.Item(20, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")                          ' Attic_To_Time_STD()
                    dg_table.Item(21, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")                         ' Attic_Stop_Fan_STD() 

                    dg_table.Item(0, 1, -1) = ""
                    dg_table.Item(1, 1, -1) = m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On                     ' Min_Tun_Fan_On
                    dg_table.Item(2, 1, -1) = m_objSysVentilationLevels.TunnelExitDelay                                         ' Tunnel_Exit_Delay
                    dg_table.Item(3, 1, -1) = DiffToView(m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff)          ' Non_Brood_diff

                    dg_table.Item(4, 1, -1) = ""
                    dg_table.Item(5, 1, -1) = m_objSysStirFan.m_structSetStirFan.DelayTime                                      ' DelayTime
                    dg_table.Item(6, 1, -1) = m_objSysStirFan.m_structSetStirFan.Duration                                       ' Duration
                    dg_table.Item(7, 1, -1) = Language("PP_Stop_Run" & m_objSysStirFan.m_structSetStirFan.StopContFlag)     ' StopContFlag
                    dg_table.Item(8, 1, -1) = m_objSysStirFan.m_structSetStirFan.Output                                         ' Output

                    dg_table.Item(9, 1, -1) = ""
                    dg_table.Item(10, 1, -1) = DiffToView(m_objSysRadiantHeaters.High_Rad_Diff)                                 ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 1, -1) = m_objSysRadiantHeaters.Ignition_Rad_Time                                         ' Ignition_Rad_Time

                    ' Vent
                    dg_table.Item(12, 1, -1) = ""
                    ' Curtain values are shown raw, with no conversion; UpdateStruct casts them
                    ' back to Byte, Short and Byte.
                    dg_table.Item(13, 1, -1) = m_objSysSTD_Curtain.MinPosition                                                  ' m_structCurtain.MinPosition
                    dg_table.Item(14, 1, -1) = m_objSysSTD_Curtain.StepsDelay                                                   ' m_structCurtain.StepsDelay
                    dg_table.Item(15, 1, -1) = m_objSysSTD_Curtain.StepSizePercent                                              ' m_structCurtain.StepSizePercent

                    ' Attic
                    dg_table.Item(16, 1, -1) = ""
                    dg_table.Item(17, 1, -1) = TempToView(m_objSysVentAndCurtainLevelsNew.AtticMinTemp, False)                         ' AtticMinTemp_STD
                    dg_table.Item(18, 1, -1) = TempToView(m_objSysVentAndCurtainLevelsNew.AtticMaxTemp, False)                         ' AtticMaxTemp_STD
                    dg_table.Item(19, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevelsNew.AtticFromTime)           ' Attic_From_Time_STD
                    dg_table.Item(20, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevelsNew.AtticToTime)             ' Attic_To_Time_STD
                    ' The ContainsKey check avoids KeyNotFoundException from the dictionary
                    ' indexer; an ID not in m_listFans shows as the none text.
                    dg_table.Item(21, 1, -1) = If(m_listFans.ContainsKey(m_objSysVentAndCurtainLevelsNew.AtticStopFanNew), m_listFans.Item(m_objSysVentAndCurtainLevelsNew.AtticStopFanNew), m_listFans.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID))                                   ' Attic_Stop_Fan_STD

                ' Versions 18–23 add row 22, the temperature source, below the attic block.
                Case 18 To 23
                    dg_table.Item(0, 0, -1) = Language("Sys_Param_Temp_And_Timer_Header")                      ' Temperature And Timer
                    dg_table.Item(1, 0, -1) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")                   ' Min_Tun_Fan_On 
                    dg_table.Item(2, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")              ' Tunnel_Exit_Delay()
                    dg_table.Item(3, 0, -1) = Language("Sys_TempCurve_Struct.Non_Brood_diff")                   ' Non_Brood_diff()

                    dg_table.Item(4, 0, -1) = Language("Sys_Param_Stir_Fan_Header")                             ' Stir Fan
                    dg_table.Item(5, 0, -1) = Language("Sys_StirFan_Struct.DelayTime")                          ' DelayTime
                    dg_table.Item(6, 0, -1) = Language("Sys_StirFan_Struct.Duration")                           ' Duration(Hours*100+min) duration delay
                    dg_table.Item(7, 0, -1) = Language("Sys_StirFan_Struct.Output")                             ' Output
                    dg_table.Item(8, 0, -1) = Language("Sys_StirFan_Struct.StopContFlag")                       '' StopContFlag (Stop-0 or Continue-1)

                    dg_table.Item(9, 0, -1) = Language("Sys_Param_Radiant_Header")                                      ' RADIANT()
                    dg_table.Item(10, 0, -1) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")          ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 0, -1) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")                 ' Ignition_Rad_Time

                    ' Vent
                    dg_table.Item(12, 0, -1) = Language("Sys_Param_Curtain_Header")                                     '  Curtain
                    dg_table.Item(13, 0, -1) = Language("m_structCurtain.MinPosition")                                  ' MinPosition 
                    dg_table.Item(14, 0, -1) = Language("m_structCurtain.StepsDelay")                                   '  StepsDelay
                    dg_table.Item(15, 0, -1) = Language("m_structCurtain.StepSizePercent")                              '  StepSizePercent
                    ' Attic
                    dg_table.Item(16, 0, -1) = Language("Sys_Param_Attic_Header")                                               ' Attic Ventilation()
                    dg_table.Item(17, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")                          ' AtticMinTemp_STD()
                    dg_table.Item(18, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")                          ' AtticMaxTemp_STD()
                    dg_table.Item(19, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")                       ' Attic_From_Time_STD()
                    dg_table.Item(20, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")                         ' Attic_To_Time_STD()
                    dg_table.Item(21, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")                        ' Attic_Stop_Fan_STD() 
                    dg_table.Item(22, 0, -1) = Language("Sys_CurtainsSetup_Struct.Temp_Choice")                                  ' Temp_Choice()

                    dg_table.Item(0, 1, -1) = ""
                    dg_table.Item(1, 1, -1) = m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On                     ' Min_Tun_Fan_On
                    dg_table.Item(2, 1, -1) = m_objSysVentilationLevels.TunnelExitDelay                                         ' Tunnel_Exit_Delay
                    dg_table.Item(3, 1, -1) = DiffToView(m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff)          ' Non_Brood_diff

                    dg_table.Item(4, 1, -1) = ""
                    dg_table.Item(5, 1, -1) = m_objSysStirFan.m_structSetStirFan.DelayTime                                      ' DelayTime
                    dg_table.Item(6, 1, -1) = m_objSysStirFan.m_structSetStirFan.Duration                                       ' Duration
                    dg_table.Item(7, 1, -1) = Language("PP_Stop_Run" & m_objSysStirFan.m_structSetStirFan.StopContFlag)     ' StopContFlag
                    dg_table.Item(8, 1, -1) = m_objSysStirFan.m_structSetStirFan.Output                                         ' Output

                    dg_table.Item(9, 1, -1) = ""
                    dg_table.Item(10, 1, -1) = DiffToView(m_objSysRadiantHeaters.High_Rad_Diff)                                 ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 1, -1) = m_objSysRadiantHeaters.Ignition_Rad_Time                                         ' Ignition_Rad_Time
                    ' Vent
                    dg_table.Item(12, 1, -1) = ""
                    dg_table.Item(13, 1, -1) = m_objSysSTD_Curtain.MinPosition                                                  ' m_structCurtain.MinPosition
                    dg_table.Item(14, 1, -1) = m_objSysSTD_Curtain.StepsDelay                                                   ' m_structCurtain.StepsDelay
                    dg_table.Item(15, 1, -1) = m_objSysSTD_Curtain.StepSizePercent                                              ' m_structCurtain.StepSizePercent

                    ' Attic
                    dg_table.Item(16, 1, -1) = ""
                    dg_table.Item(17, 1, -1) = TempToView(m_objSysVentAndCurtainLevelsTableVer5.AtticMinTemp, False)                         ' AtticMinTemp_STD
                    dg_table.Item(18, 1, -1) = TempToView(m_objSysVentAndCurtainLevelsTableVer5.AtticMaxTemp, False)                         ' AtticMaxTemp_STD
                    dg_table.Item(19, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevelsTableVer5.AtticFromTime)           ' Attic_From_Time_STD
                    dg_table.Item(20, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevelsTableVer5.AtticToTime)             ' Attic_To_Time_STD
                    dg_table.Item(21, 1, -1) = If(m_listFans.ContainsKey(m_objSysVentAndCurtainLevelsTableVer5.AtticStopFanNew), m_listFans.Item(m_objSysVentAndCurtainLevelsTableVer5.AtticStopFanNew), m_listFans.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID))                                   ' Attic_Stop_Fan_STD
                    ' TempChoice is used directly as a list index, so only 0 (average) and 1
                    ' (attic) can be shown; any other stored value makes the List indexer throw
                    ' ArgumentOutOfRangeException.
                    dg_table.Item(22, 1, -1) = m_strListTempChoice.Item(m_objSysVentAndCurtainLevelsTableVer5.TempChoice)  ' Temp_Choice

                ' Layout for versions outside 1–23: rows 5 and 6 use different label keys, and row
                ' 6 shows Duration as off/on text.
                Case Else
                    dg_table.Item(0, 0, -1) = Language("Sys_Param_Temp_And_Timer_Header")                      ' Temperature And Timer
                    dg_table.Item(1, 0, -1) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")                   ' Min_Tun_Fan_On 
                    dg_table.Item(2, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")              ' Tunnel_Exit_Delay()
                    dg_table.Item(3, 0, -1) = Language("Sys_TempCurve_Struct.Non_Brood_diff")                   ' Non_Brood_diff()

                    dg_table.Item(4, 0, -1) = Language("Sys_Param_Stir_Fan_Header")                             ' Stir Fan
                    dg_table.Item(5, 0, -1) = Language("Sys_StirFan_Struct.CycleDelayTime")                          ' DelayTime
                    dg_table.Item(6, 0, -1) = Language("Sys_StirFan_Struct.OperateDurationCycle")                           ' Duration(Hours*100+min) duration delay
                    dg_table.Item(7, 0, -1) = Language("Sys_StirFan_Struct.Output")                             ' Output
                    dg_table.Item(8, 0, -1) = Language("Sys_StirFan_Struct.StopContFlag")                       '' StopContFlag (Stop-0 or Continue-1)

                    dg_table.Item(9, 0, -1) = Language("Sys_Param_Radiant_Header")                                      ' RADIANT()
                    dg_table.Item(10, 0, -1) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")          ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 0, -1) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")                 ' Ignition_Rad_Time

                    ' Vent
                    dg_table.Item(12, 0, -1) = Language("Sys_Param_Curtain_Header")                                     '  Curtain
                    dg_table.Item(13, 0, -1) = Language("m_structCurtain.MinPosition")                                  ' MinPosition 
                    dg_table.Item(14, 0, -1) = Language("m_structCurtain.StepsDelay")                                   '  StepsDelay
                    dg_table.Item(15, 0, -1) = Language("m_structCurtain.StepSizePercent")                              '  StepSizePercent
                    ' Attic
                    dg_table.Item(16, 0, -1) = Language("Sys_Param_Attic_Header")                                               ' Attic Ventilation()
                    dg_table.Item(17, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")                          ' AtticMinTemp_STD()
                    dg_table.Item(18, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")                          ' AtticMaxTemp_STD()
                    dg_table.Item(19, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")                       ' Attic_From_Time_STD()
                    dg_table.Item(20, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")                         ' Attic_To_Time_STD()
                    dg_table.Item(21, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")                        ' Attic_Stop_Fan_STD() 
                    dg_table.Item(22, 0, -1) = Language("Sys_CurtainsSetup_Struct.Temp_Choice")                                  ' Temp_Choice()

                    dg_table.Item(0, 1, -1) = ""
                    dg_table.Item(1, 1, -1) = m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On                     ' Min_Tun_Fan_On
                    dg_table.Item(2, 1, -1) = m_objSysVentilationLevels.TunnelExitDelay                                         ' Tunnel_Exit_Delay
                    dg_table.Item(3, 1, -1) = DiffToView(m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff)          ' Non_Brood_diff

                    dg_table.Item(4, 1, -1) = ""
                    dg_table.Item(5, 1, -1) = m_objSysStirFan.m_structSetStirFan.DelayTime                                      ' DelayTime
                    ' Duration picks the off/on text here: 0 gives HK_FeedScaleOffOn0 and 1 gives
                    ' HK_FeedScaleOffOn1, matching combo positions 0 and 1.
                    dg_table.Item(6, 1, -1) = Language("HK_FeedScaleOffOn" & m_objSysStirFan.m_structSetStirFan.Duration) ' Feed_Scale_OffOn
                    dg_table.Item(7, 1, -1) = Language("PP_Stop_Run" & m_objSysStirFan.m_structSetStirFan.StopContFlag)     ' StopContFlag
                    dg_table.Item(8, 1, -1) = m_objSysStirFan.m_structSetStirFan.Output                                         ' Output

                    dg_table.Item(9, 1, -1) = ""
                    dg_table.Item(10, 1, -1) = DiffToView(m_objSysRadiantHeaters.High_Rad_Diff)                                 ' High_Rad_Diff_ForStandard
                    dg_table.Item(11, 1, -1) = m_objSysRadiantHeaters.Ignition_Rad_Time                                         ' Ignition_Rad_Time
                    ' Vent
                    dg_table.Item(12, 1, -1) = ""
                    dg_table.Item(13, 1, -1) = m_objSysSTD_Curtain.MinPosition                                                  ' m_structCurtain.MinPosition
                    dg_table.Item(14, 1, -1) = m_objSysSTD_Curtain.StepsDelay                                                   ' m_structCurtain.StepsDelay
                    dg_table.Item(15, 1, -1) = m_objSysSTD_Curtain.StepSizePercent                                              ' m_structCurtain.StepSizePercent

                    ' Attic
                    dg_table.Item(16, 1, -1) = ""
                    dg_table.Item(17, 1, -1) = TempToView(m_objSysVentAndCurtainLevelsTableVer7.AtticMinTemp, False)                         ' AtticMinTemp_STD
                    dg_table.Item(18, 1, -1) = TempToView(m_objSysVentAndCurtainLevelsTableVer7.AtticMaxTemp, False)                         ' AtticMaxTemp_STD
                    dg_table.Item(19, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevelsTableVer7.AtticFromTime)           ' Attic_From_Time_STD
                    dg_table.Item(20, 1, -1) = Utilities.FromNumToTime(m_objSysVentAndCurtainLevelsTableVer7.AtticToTime)             ' Attic_To_Time_STD
                    dg_table.Item(21, 1, -1) = If(m_listFans.ContainsKey(m_objSysVentAndCurtainLevelsTableVer7.AtticStopFanNew), m_listFans.Item(m_objSysVentAndCurtainLevelsTableVer7.AtticStopFanNew), m_listFans.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID))                                   ' Attic_Stop_Fan_STD
                    ' Same index rule as the TableVer5 branch: TempChoice must be 0 or 1.
                    dg_table.Item(22, 1, -1) = m_strListTempChoice.Item(m_objSysVentAndCurtainLevelsTableVer7.TempChoice)  ' Temp_Choice

            End Select
        End If


        ' Runs after every cell is set, for all versions, so the base update sees the filled
        ' table.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Writes edited grid values back into the related objects. Typed cells are read from dg_table
    ''' and converted with CType or the transmit helpers. Combo cells are read from dg_display, and
    ''' the value is used as a flag or as a position in m_listFans.Keys. Nothing is transmitted
    ''' here; TransmitData sends the objects afterwards.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Row numbers in each branch must match the layout PrepareGridForDisplay and
        ' ConvertDataFromStructureToDataTable set up for the same version.
        Select Case MemoryVersion
            Case 1 To 16
                ' CType to Byte rounds a fraction to the nearest whole number, with halves going
                ' to even, and throws OverflowException outside 0–255, for example on 256. A
                ' non-numeric string throws InvalidCastException.
                m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On = CType(dg_table.Item(1, 1, -1), Byte)         ' Min_Tun_Fan_On 
                ' Short accepts −32768 to 32767; values outside that range throw
                ' OverflowException.
                m_objSysVentilationLevels.TunnelExitDelay = CType(dg_table.Item(2, 1, -1), Short)      ' Tunnel_Exit_Delay
                ' The shown difference is turned back into its stored form by DiffToTransmit, the
                ' counterpart of DiffToView.
                m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(CType(dg_table.Item(3, 1, -1), Single))  ' Non_Brood_diff()
                ' Stir Fan()
                m_objSysStirFan.m_structSetStirFan.DelayTime = CType(dg_table.Item(5, 1, -1), Short)           ' DelayTime
                m_objSysStirFan.m_structSetStirFan.Duration = CType(dg_table.Item(6, 1, -1), Short)            ' Duration(Hours*100+min) duration delay
                ' The combo position is taken as the flag itself: position 0 stores 0 (stop) and
                ' position 1 stores 1 (continue).
                m_objSysStirFan.m_structSetStirFan.StopContFlag = CType(dg_display.Item(7, 1), Byte)       '' StopContFlag (Stop-0 or Continue-1)
                ' In versions 1–23 Output is read from dg_display; the branch for other versions
                ' reads it from dg_table instead.
                m_objSysStirFan.m_structSetStirFan.Output = CType(dg_display.Item(8, 1), Short)            ' Output
                ' RADIANT()
                m_objSysRadiantHeaters.High_Rad_Diff = DiffToTransmit(CType(dg_table.Item(10, 1, -1), Single))                   ' High_Rad_Diff_ForStandard
                m_objSysRadiantHeaters.Ignition_Rad_Time = CType(dg_table.Item(11, 1, -1), Byte)                   ' Ignition_Rad_Time
                ' Attic
                m_objSysVentAndCurtainLevels.AtticMinTemp = TempToTransmit(CType(dg_table.Item(13, 1, -1), Single))          ' AtticMinTemp_STD
                m_objSysVentAndCurtainLevels.AtticMaxTemp = TempToTransmit(CType(dg_table.Item(14, 1, -1), Single))                ' AtticMaxTemp_STD
                ' The time cell is read as a string and turned back into the stored number by
                ' FromTimeToNum, the counterpart of FromNumToTime.
                m_objSysVentAndCurtainLevels.AtticFromTime = Utilities.FromTimeToNum(CType(dg_table.Item(15, 1, -1), String))      ' Attic_From_Time_STD
                m_objSysVentAndCurtainLevels.AtticToTime = Utilities.FromTimeToNum(CType(dg_table.Item(16, 1, -1), String))                ' Attic_To_Time_STD
                ' The chosen combo position is mapped back to a device ID by its place in
                ' m_listFans.Keys. Position 0 stores NONE_DEVICE_ID, and with at least two tunnel
                ' fans, position 2 stores the second tunnel fan's ID.
                m_objSysVentAndCurtainLevels.AtticStopFanNew = m_listFans.Keys(dg_display.Item(17, 1))                ' Attic_Stop_Fan_STD

            ' Version 17 reads the same first rows, then the curtain rows 13–15 and the attic rows
            ' 17–21.
            Case 17
                m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On = CType(dg_table.Item(1, 1, -1), Byte)         ' Min_Tun_Fan_On 
                m_objSysVentilationLevels.TunnelExitDelay = CType(dg_table.Item(2, 1, -1), Short)      ' Tunnel_Exit_Delay
                m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(CType(dg_table.Item(3, 1, -1), Single))  ' Non_Brood_diff()
                ' Stir Fan()
                m_objSysStirFan.m_structSetStirFan.DelayTime = CType(dg_table.Item(5, 1, -1), Short)           ' DelayTime
                m_objSysStirFan.m_structSetStirFan.Duration = CType(dg_table.Item(6, 1, -1), Short)            ' Duration(Hours*100+min) duration delay
                m_objSysStirFan.m_structSetStirFan.StopContFlag = CType(dg_display.Item(7, 1), Byte)       '' StopContFlag (Stop-0 or Continue-1)
                m_objSysStirFan.m_structSetStirFan.Output = CType(dg_display.Item(8, 1), Short)            ' Output
                ' RADIANT()
                m_objSysRadiantHeaters.High_Rad_Diff = DiffToTransmit(CType(dg_table.Item(10, 1, -1), Single))                   ' High_Rad_Diff_ForStandard
                m_objSysRadiantHeaters.Ignition_Rad_Time = CType(dg_table.Item(11, 1, -1), Byte)                   ' Ignition_Rad_Time
                ' Vent
                m_objSysSTD_Curtain.MinPosition = CType(dg_table.Item(13, 1, -1), Byte)          ' m_structCurtain.MinPosition
                m_objSysSTD_Curtain.StepsDelay = CType(dg_table.Item(14, 1, -1), Short)         ' m_structCurtain.StepsDelay
                m_objSysSTD_Curtain.StepSizePercent = CType(dg_table.Item(15, 1, -1), Byte)          ' m_structCurtain.StepSizePercent
                m_objSysVentAndCurtainLevelsNew.AtticMinTemp = TempToTransmit(CType(dg_table.Item(17, 1, -1), Single))          ' AtticMinTemp_STD
                m_objSysVentAndCurtainLevelsNew.AtticMaxTemp = TempToTransmit(CType(dg_table.Item(18, 1, -1), Single))                ' AtticMaxTemp_STD
                m_objSysVentAndCurtainLevelsNew.AtticFromTime = Utilities.FromTimeToNum(CType(dg_table.Item(19, 1, -1), String))      ' Attic_From_Time_STD
                m_objSysVentAndCurtainLevelsNew.AtticToTime = Utilities.FromTimeToNum(CType(dg_table.Item(20, 1, -1), String))                ' Attic_To_Time_STD
                ' The stop fan is mapped from the combo position as in versions 1–16, now at row
                ' 21.
                m_objSysVentAndCurtainLevelsNew.AtticStopFanNew = m_listFans.Keys(dg_display.Item(21, 1))                ' Attic_Stop_Fan_STD


            ' Versions 18–23 work as version 17 but use the TableVer5 object, plus row 22.
            Case 18 To 23
                m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On = CType(dg_table.Item(1, 1, -1), Byte)         ' Min_Tun_Fan_On 
                m_objSysVentilationLevels.TunnelExitDelay = CType(dg_table.Item(2, 1, -1), Short)      ' Tunnel_Exit_Delay
                m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(CType(dg_table.Item(3, 1, -1), Single))  ' Non_Brood_diff()
                ' Stir Fan()
                m_objSysStirFan.m_structSetStirFan.DelayTime = CType(dg_table.Item(5, 1, -1), Short)           ' DelayTime
                m_objSysStirFan.m_structSetStirFan.Duration = CType(dg_table.Item(6, 1, -1), Short)            ' Duration(Hours*100+min) duration delay
                m_objSysStirFan.m_structSetStirFan.StopContFlag = CType(dg_display.Item(7, 1), Byte)       '' StopContFlag (Stop-0 or Continue-1)
                m_objSysStirFan.m_structSetStirFan.Output = CType(dg_display.Item(8, 1), Short)            ' Output

                ' RADIANT()
                m_objSysRadiantHeaters.High_Rad_Diff = DiffToTransmit(CType(dg_table.Item(10, 1, -1), Single))                   ' High_Rad_Diff_ForStandard
                m_objSysRadiantHeaters.Ignition_Rad_Time = CType(dg_table.Item(11, 1, -1), Byte)                   ' Ignition_Rad_Time

                ' Vent
                m_objSysSTD_Curtain.MinPosition = CType(dg_table.Item(13, 1, -1), Byte)          ' m_structCurtain.MinPosition
                m_objSysSTD_Curtain.StepsDelay = CType(dg_table.Item(14, 1, -1), Short)         ' m_structCurtain.StepsDelay
                m_objSysSTD_Curtain.StepSizePercent = CType(dg_table.Item(15, 1, -1), Byte)          ' m_structCurtain.StepSizePercent


                m_objSysVentAndCurtainLevelsTableVer5.AtticMinTemp = TempToTransmit(CType(dg_table.Item(17, 1, -1), Single))          ' AtticMinTemp_STD
                m_objSysVentAndCurtainLevelsTableVer5.AtticMaxTemp = TempToTransmit(CType(dg_table.Item(18, 1, -1), Single))                ' AtticMaxTemp_STD
                m_objSysVentAndCurtainLevelsTableVer5.AtticFromTime = Utilities.FromTimeToNum(CType(dg_table.Item(19, 1, -1), String))      ' Attic_From_Time_STD
                m_objSysVentAndCurtainLevelsTableVer5.AtticToTime = Utilities.FromTimeToNum(CType(dg_table.Item(20, 1, -1), String))                ' Attic_To_Time_STD
                m_objSysVentAndCurtainLevelsTableVer5.AtticStopFanNew = m_listFans.Keys(dg_display.Item(21, 1))                ' Attic_Stop_Fan_STD
                ' The combo position becomes TempChoice directly: 0 average and 1 attic, the order
                ' set in InitializeTable.
                m_objSysVentAndCurtainLevelsTableVer5.TempChoice = CType(dg_display.Item(22, 1), Short)  ' Temp_Choice

            ' Versions outside 1–23 differ in rows 6 and 8: Duration comes from the off/on combo
            ' and Output from the table.
            Case Else
                m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On = CType(dg_table.Item(1, 1, -1), Byte)         ' Min_Tun_Fan_On 
                m_objSysVentilationLevels.TunnelExitDelay = CType(dg_table.Item(2, 1, -1), Short)      ' Tunnel_Exit_Delay
                m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(CType(dg_table.Item(3, 1, -1), Single))  ' Non_Brood_diff()
                ' Stir Fan()
                m_objSysStirFan.m_structSetStirFan.DelayTime = CType(dg_table.Item(5, 1, -1), Short)           ' DelayTime
                ' Duration receives the off/on combo position, 0 for off and 1 for on, which
                ' ConvertDataFromStructureToDataTable turns back into HK_FeedScaleOffOn text.
                m_objSysStirFan.m_structSetStirFan.Duration = CType(dg_display.Item(6, 1), Short)            ' Duration(Hours*100+min) duration delay
                m_objSysStirFan.m_structSetStirFan.StopContFlag = CType(dg_display.Item(7, 1), Byte)       '' StopContFlag (Stop-0 or Continue-1)
                m_objSysStirFan.m_structSetStirFan.Output = CType(dg_table.Item(8, 1, -1), Short)            ' Output
                ' RADIANT()
                m_objSysRadiantHeaters.High_Rad_Diff = DiffToTransmit(CType(dg_table.Item(10, 1, -1), Single))                   ' High_Rad_Diff_ForStandard
                m_objSysRadiantHeaters.Ignition_Rad_Time = CType(dg_table.Item(11, 1, -1), Byte)                   ' Ignition_Rad_Time
                ' Vent
                m_objSysSTD_Curtain.MinPosition = CType(dg_table.Item(13, 1, -1), Byte)          ' m_structCurtain.MinPosition
                m_objSysSTD_Curtain.StepsDelay = CType(dg_table.Item(14, 1, -1), Short)         ' m_structCurtain.StepsDelay
                m_objSysSTD_Curtain.StepSizePercent = CType(dg_table.Item(15, 1, -1), Byte)          ' m_structCurtain.StepSizePercent
                m_objSysVentAndCurtainLevelsTableVer7.AtticMinTemp = TempToTransmit(CType(dg_table.Item(17, 1, -1), Single))          ' AtticMinTemp_STD
                m_objSysVentAndCurtainLevelsTableVer7.AtticMaxTemp = TempToTransmit(CType(dg_table.Item(18, 1, -1), Single))                ' AtticMaxTemp_STD
                m_objSysVentAndCurtainLevelsTableVer7.AtticFromTime = Utilities.FromTimeToNum(CType(dg_table.Item(19, 1, -1), String))      ' Attic_From_Time_STD
                m_objSysVentAndCurtainLevelsTableVer7.AtticToTime = Utilities.FromTimeToNum(CType(dg_table.Item(20, 1, -1), String))                ' Attic_To_Time_STD
                ' The row 21 position maps to a fan ID through m_listFans.Keys, and the row 22
                ' position becomes TempChoice, as in versions 18–23.
                m_objSysVentAndCurtainLevelsTableVer7.AtticStopFanNew = m_listFans.Keys(dg_display.Item(21, 1))                ' Attic_Stop_Fan_STD
                m_objSysVentAndCurtainLevelsTableVer7.TempChoice = CType(dg_display.Item(22, 1), Short)  ' Temp_Choice

        End Select


    End Sub

    ''' <summary>
    ''' Returns True as soon as one of the RadiantLow, RadiantHigh or RadiantIgnition output groups
    ''' reports a connected device, checking them in that order. Returns False when none does.
    ''' </summary>
    Private Function CheckRadiant() As Boolean
        If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("RadiantLow", TypeOfIO.Output) Then Return True
        If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("RadiantHigh", TypeOfIO.Output) Then Return True
        If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("RadiantIgnition", TypeOfIO.Output) Then Return True
        Return False
    End Function
End Class
