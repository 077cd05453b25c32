' Handles the water-on-demand table, which exchanges 50 fixed rows with the controller through
' conv_buf and shows them in a grid. Table_Version picks the layout: version 1 rows carry valve,
' day and a from/to time, while later versions carry day, start time, one on/off flag per
' connected water-on-demand output and, when a pressure input is connected, a pressure.
' InitializeTable empties both record lists and the PCToController pass of CopyData refills them.
' ConvertDataFromStructureToDataTable then shows them, and UpdateStruct writes grid edits back
' into the same entries, which the other copy direction reads. SetRowsAndColsNum and
' PrepareGridForDisplay must agree with the column layout the conversions use.
Imports DalnoMex

''' <summary>
''' All about WaterOnDemand
''' </summary>
''' <remarks>Comunication with PC</remarks>
Public Class WaterOnDemand
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Declared Object so one field can hold either record class; its members are reached by late
    ''' binding, and the DirectCast calls reach Pressure through the version 2 type.
    ''' </summary>
    Protected m_structWaterOnDemand As Object   ' WaterOnDemand_Struct
    Const ARRAY_SIZE As Short = 50
    Dim m_listStructWaterOnDemand As New List(Of WaterOnDemand_Struct)
    Dim m_listStructWaterOnDemandVer2 As New List(Of WaterOnDemand_Struct_Ver2)
    ''' <summary>
    ''' Maps each water-on-demand output ID to its column caption (the group's display name, a space
    ''' and the device number); its count sets how many flags each version 2 record holds.
    ''' </summary>
    Dim m_listWOD As New Dictionary(Of Integer, String)

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = CommandIDRelatedToTables.PP_WaterOnDemand
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Only version 1 uses the single-valve record; every other version number takes the
        ' version 2 layout.
        Select Case Me.Table_Version

            Case 1
                m_structWaterOnDemand = New WaterOnDemand_Struct


            Case Else
                m_structWaterOnDemand = New WaterOnDemand_Struct_Ver2
                m_listWOD.Clear()

                Dim listWodIDs As New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("WaterOnDemand", TypeOfIO.DOutType, True))

                ' m_listWOD stays empty unless an output of the group is connected on a relay
                ' card, and then version 2 records carry no flags.
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WaterOnDemand", TypeOfIO.DOutType, CARD_KIND.DC07_Relays_Card_ID) Then
                    For i As Integer = 0 To listWodIDs.Count - 1
                        m_listWOD.Add(listWodIDs.Item(i), _
                        m_objDevicesGroupsManager.GroupNameForDisplay("WaterOnDemand", CARD_KIND.DC07_Relays_Card_ID) & " " & _
                        m_objDevicesGroupsManager.DeviceNumber(listWodIDs.Item(i)))
                    Next
                End If
        End Select
        ' Both lists are emptied, so the PCToController pass of CopyData must run before any
        ' display or update method indexes rows 0 to 49.
        m_listStructWaterOnDemand.Clear()
        m_listStructWaterOnDemandVer2.Clear()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version

            Case 1
                CopyDataVer1(data_direction)

            Case Else
                CopyDataVer2(data_direction)
        End Select
    End Sub

    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' lngptr is the position in conv_buf shared by every field of all 50 records, so the field
        ' order here must match the controller's record layout exactly.
        Dim lngptr As Integer
        lngptr = 1
        For i As Integer = 0 To 49
            ' In the PCToController direction each record is built fresh from the buffer and
            ' appended; in the other direction the existing entry i is written out, which needs
            ' the list already filled.
            If data_direction = DataDirection.PCToController Then
                m_structWaterOnDemand = New WaterOnDemand_Struct
            Else
                m_structWaterOnDemand = m_listStructWaterOnDemand(i)
            End If
            Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.Valve, data_direction, lngptr)
            Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.Day, data_direction, lngptr)
            Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.FromTime, data_direction, lngptr)
            Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.ToTime, data_direction, lngptr)
            If data_direction = DataDirection.PCToController Then
                m_listStructWaterOnDemand.Add(m_structWaterOnDemand)
            End If
        Next
    End Sub

    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim lngptr As Integer
        lngptr = 1
        Dim shortValve As Short
        For i As Integer = 0 To 49
            If data_direction = DataDirection.PCToController Then
                m_structWaterOnDemand = New WaterOnDemand_Struct_Ver2
            Else
                m_structWaterOnDemand = m_listStructWaterOnDemandVer2(i)
            End If

            Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.Day, data_direction, lngptr)
            Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.FromTime, data_direction, lngptr)
            ' One Short per entry in m_listWOD; e.g. three connected outputs give three flags
            ' after the start time, so the record length depends on what is connected.
            For x As Short = 0 To m_listWOD.Count - 1
                If data_direction = DataDirection.PCToController Then
                    Utilities.ElementConverterA(conv_buf, shortValve, data_direction, lngptr)
                    m_structWaterOnDemand.Active.add(shortValve)
                Else
                    Utilities.ElementConverterA(conv_buf, m_structWaterOnDemand.Active(x), data_direction, lngptr)
                End If
            Next

            ' Pressure follows the flags only when a WOD device is connected on an analog input
            ' card; the same test in the display, column-count and update methods keeps the
            ' pressure column in step with the buffer.
            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WOD", TypeOfIO.DOutType, CARD_KIND.DC03_AnalogInput_Card_ID) Then
                Utilities.ElementConverterA(conv_buf, DirectCast(m_structWaterOnDemand, WaterOnDemand_Struct_Ver2).Pressure, data_direction, lngptr)
            End If

            If data_direction = DataDirection.PCToController Then
                m_listStructWaterOnDemandVer2.Add(DirectCast(m_structWaterOnDemand, WaterOnDemand_Struct_Ver2))
            End If
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CaptionText = m_strTableCaption
        Dim iCol As Integer

        For iCol = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(iCol) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Column 0 holds the day and column 1 a time in both versions, matching the order in which
        ' ConvertDataFromStructureToDataTable fills them.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_WOD_Header1").ToString
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{00:00}"

        Select Case Me.Table_Version
            Case 1
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_WOD_Header2").ToString
                dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_WOD_Header3").ToString
                dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_WOD_Header4").ToString

                dg_display.ColumnFormat(2) = "{00:00}"
                dg_display.ColumnFormat(3) = "{0:0}"

            Case Else
                Dim byteColsIndex As Byte
                byteColsIndex = 2

                Dim strPresssure As String = ""

                ' Columns from 2 onward get one checkbox per connected output, captioned from
                ' m_listWOD in key order, then the pressure column; this needs m_listWOD to have
                ' an entry for each device the group reports as connected.
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("TimeStrWithFormat").ToString

                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WaterOnDemand", TypeOfIO.DOutType, CARD_KIND.DC07_Relays_Card_ID) Then
                    For iCol = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("WaterOnDemand", TypeOfIO.DOutType) - 1
                        dg_display.TheDataGrid.Columns(byteColsIndex).HeaderText = m_listWOD.Item(m_listWOD.Keys(iCol))
                        dg_display.ColumnPresentation(byteColsIndex) = New DataGridViewCheckBoxCell
                        byteColsIndex += 1
                    Next
                End If


                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WOD", TypeOfIO.DOutType, CARD_KIND.DC03_AnalogInput_Card_ID) Then
                    ' PSI is shown as a whole number; other units keep two decimals.
                    Select Case Me.PressureUnit
                        Case PressureUnits.BAR
                            strPresssure = Language("PP_Pressure_Unit" & CType(PressureUnits.ATM, Byte))
                            dg_display.ColumnFormat(byteColsIndex) = "{0:0.00}"

                        Case PressureUnits.PSI
                            strPresssure = Language("PP_Pressure_Unit" & CType((Me.PressureUnit), Byte))
                            dg_display.ColumnFormat(byteColsIndex) = "{0:0}"

                        Case Else
                            strPresssure = Language("PP_Pressure_Unit" & CType((Me.PressureUnit), Byte))
                            dg_display.ColumnFormat(byteColsIndex) = "{0:0.00}"
                    End Select

                    dg_display.TheDataGrid.Columns(byteColsIndex).HeaderText = String.Concat(Language("PP_WOD_Header6").ToString, " (", strPresssure, ")")
                End If

        End Select

        Return True

    End Function

    ''' <summary>
    ''' The column count must cover every index that PrepareGridForDisplay and the conversions
    ''' touch: e.g. version 2 with three connected outputs and a pressure input gives 2 + 3 + 1 = 6
    ''' columns (day, time, three flags, pressure).
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 50

        Select Case Me.Table_Version
            Case 1
                m_intTableTotalColumns = 4

            Case Else
                m_intTableTotalColumns = 2

                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WaterOnDemand", TypeOfIO.DOutType, CARD_KIND.DC07_Relays_Card_ID) Then
                    For i As Integer = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("WaterOnDemand", TypeOfIO.DOutType) - 1
                        m_intTableTotalColumns += 1
                    Next
                End If

                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WOD", TypeOfIO.DOutType, CARD_KIND.DC03_AnalogInput_Card_ID) Then
                    m_intTableTotalColumns += 1
                End If

        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then
            ConvertDataFromStructureToDataTableVer1(dg_table)
        Else
            ConvertDataFromStructureToDataTableVer2(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Grid order is day, from, to, valve, which differs from the buffer order in CopyDataVer1.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As datagridTable)
        For i As Integer = 0 To 49
            m_structWaterOnDemand = m_listStructWaterOnDemand(i)
            dg_table.AddData(m_structWaterOnDemand.Day, i, 0)
            dg_table.AddData(Utilities.FromNumToTime(m_structWaterOnDemand.FromTime), i, 1)
            dg_table.AddData(Utilities.FromNumToTime(m_structWaterOnDemand.ToTime), i, 2)
            dg_table.AddData(m_structWaterOnDemand.Valve, i, 3)
        Next

        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer2(ByRef dg_table As datagridTable)
        For i As Integer = 0 To 49
            m_structWaterOnDemand = m_listStructWaterOnDemandVer2(i)
            dg_table.AddData(m_structWaterOnDemand.Day, i, 0)
            dg_table.AddData(Utilities.FromNumToTime(m_structWaterOnDemand.FromTime), i, 1)
            Dim bytCol As Byte
            bytCol = 2
            ' Flags fill columns 2 upward, so bytCol ends one past the last flag, where the
            ' pressure goes.
            For x As Short = 0 To m_structWaterOnDemand.Active.count - 1
                dg_table.AddData(m_structWaterOnDemand.Active(x), i, bytCol)
                bytCol += 1
            Next

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WOD", TypeOfIO.DOutType, CARD_KIND.DC03_AnalogInput_Card_ID) Then
                ' A zero pressure is shown as the raw 0 rather than passed through
                ' PressureToViewWithoutNone.
                If m_structWaterOnDemand.Pressure <> 0 Then
                    dg_table.AddData(PressureToViewWithoutNone(DirectCast(m_structWaterOnDemand, WaterOnDemand_Struct_Ver2).Pressure), i, bytCol)
                Else
                    dg_table.AddData(m_structWaterOnDemand.Pressure, i, bytCol)
                End If
            End If

        Next

        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                   ByRef dg_display As datagridDisplay, _
                                   Optional ByRef AbortTransmit As Boolean = False)
        ' Version 1 is given a literal False, so the caller's AbortTransmit is left unchanged on
        ' that path.
        If Me.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display, False)
        Else
            UpdateStructVer2(dg_table, dg_display, AbortTransmit)
        End If


    End Sub

    Public Sub UpdateStructVer1(ByRef dg_table As datagridTable, _
                                 ByRef dg_display As datagridDisplay, _
                                 Optional ByRef AbortTransmit As Boolean = False)
        For i As Integer = 0 To 49
            m_structWaterOnDemand = m_listStructWaterOnDemand(i)
            ' Each row's cells are parsed back into the same record; a cell that CShort or CSng
            ' cannot convert raises an exception here, as this version has no handler.
            m_structWaterOnDemand.Day = CShort(dg_table.Data(i, 0))
            m_structWaterOnDemand.FromTime = Utilities.FromTimeToNum(dg_table.Data(i, 1))
            m_structWaterOnDemand.ToTime = Utilities.FromTimeToNum(dg_table.Data(i, 2))
            m_structWaterOnDemand.Valve = CSng(dg_table.Data(i, 3))
            ' RemoveAt then Insert at index i puts the record back in its slot, leaving the list's
            ' count and order unchanged.
            m_listStructWaterOnDemand.RemoveAt(i)
            m_listStructWaterOnDemand.Insert(i, m_structWaterOnDemand)
        Next


    End Sub

    Public Sub UpdateStructVer2(ByRef dg_table As datagridTable, _
                                 ByRef dg_display As datagridDisplay, _
                                 Optional ByRef AbortTransmit As Boolean = False)
        Dim bytCol As Byte
        Try
            For i As Integer = 0 To 49
                m_structWaterOnDemand = m_listStructWaterOnDemandVer2(i)

                m_structWaterOnDemand.Day = CShort(dg_table.Data(i, 0))
                m_structWaterOnDemand.FromTime = Utilities.FromTimeToNum(dg_table.Data(i, 1))

                bytCol = 2
                For x As Short = 0 To m_structWaterOnDemand.Active.count - 1
                    ' A checkbox cell reading "False" clears the flag; any other value sets it to
                    ' 1.
                    If dg_table.Data(i, bytCol) = "False" Then
                        m_structWaterOnDemand.Active(x) = 0
                    Else
                        m_structWaterOnDemand.Active(x) = 1
                    End If
                    bytCol += 1
                Next

                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WOD", TypeOfIO.DOutType, CARD_KIND.DC03_AnalogInput_Card_ID) Then
                    ' bytCol is now 2 plus the number of flags, which is the pressure column;
                    ' PressureToTransmit converts the shown value for the record.
                    DirectCast(m_structWaterOnDemand, WaterOnDemand_Struct_Ver2).Pressure = PressureToTransmit(dg_table.Data(i, bytCol))
                End If

                m_listStructWaterOnDemandVer2.RemoveAt(i)
                m_listStructWaterOnDemandVer2.Insert(i, m_structWaterOnDemand)
            Next


        Catch ex As Exception
            AbortTransmit = True
        End Try

    End Sub


#Region "Private Classes"

    ''' <summary>
    ''' Version 1 record, converted in the order Valve, Day, FromTime, ToTime.
    ''' </summary>
    Public Class WaterOnDemand_Struct
        Public Valve As Short
        Public Day As Short
        Public FromTime As Short
        Public ToTime As Short
    End Class

    ''' <summary>
    ''' Version 2 record; it inherits Valve and ToTime but CopyDataVer2 converts neither. Active
    ''' holds one Short per m_listWOD entry, and Pressure is in the buffer only when the WOD
    ''' pressure input is connected.
    ''' </summary>
    Public Class WaterOnDemand_Struct_Ver2
        Inherits WaterOnDemand_Struct
        Public Active As New List(Of Short)
        Public Pressure As Single
    End Class

#End Region

End Class
