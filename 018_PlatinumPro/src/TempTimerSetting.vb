' Holds the controller's temperature on/off table as a list of per-row records and moves it
' between the controller byte buffer conv_buf and an editable grid. InitializeTable works out how
' many records to expect, and CopyDataForReceive parses that many from conv_buf into
' m_listObjTempTimer. SetRowsAndColsNum, PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable then size, style and fill the grid from that list, with list
' index equal to row index. Edits are checked cell by cell in ValueValidation against help_array,
' written back into the records by UpdateStruct, and serialised by CopyDataForTransmit in the same
' field order as they were read. From memory version 17 a Natural column and curtain and
' natural-setting rows are added, so most methods branch between the two column enums.
Imports Velvono.DeviceGroupData
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.Windows.Forms

Public Class TempTimerSetting
    Inherits cPlatinumProTable

    ''' <summary>
    ''' One table row. Device, Temp_On, Temp_Of, Mode and Ooption are read from and written to the
    ''' controller; the flags and names are derived from the device key in CopyDataForReceive.
    ''' </summary>
    Private Structure TempTimerStruct
        Dim Device As UInteger
        Dim Temp_On As Single
        Dim Temp_Of As Single
        ''' <summary>
        ''' Bit flags as the grid methods use them: 1 is the MIN_VENT column, 2 the NATURAL column
        ''' and 4 the TUNNEL column.
        ''' </summary>
        Dim Mode As Byte
        ''' <summary>
        ''' Index of the option entry; ConvertDataFromStructureToDataTable appends it to a
        ''' PP_TempTimerComboFan or PP_TempTimerComboOther resource key.
        ''' </summary>
        Dim Ooption As Byte
        ''' <summary>
        ''' When True the Mode bits are shown in the checkbox columns; when False those cells are
        ''' left blank.
        ''' </summary>
        Dim CheckBox1 As Boolean
        Dim CheckBox2 As Boolean
        ''' <summary>
        ''' When True the option column shows combo text; when False it is blank, and UpdateStruct
        ''' then stores 0.
        ''' </summary>
        Dim ComboBox As Boolean
        ''' <summary>
        ''' Text shown in the Device column, prefixed by "* " for digital-with-feedback groups and
        ''' by two spaces otherwise; DeviceName below is the plain key that every Select Case in the
        ''' class switches on.
        ''' </summary>
        Dim DeviceName_Num As String
        Dim DeviceName As String      'This is for manipulation in code
    End Structure

    ''' <summary>
    ''' Rows in controller order; index i is grid row i and the i-th record in conv_buf for every
    ''' method here.
    ''' </summary>
    Private m_listObjTempTimer As New List(Of TempTimerStruct)
    ''' <summary>
    ''' Scratch record shared by the receive, transmit and update loops; its value only matters
    ''' within one loop iteration.
    ''' </summary>
    Private m_ObjTempTimer As TempTimerStruct
    ''' <summary>
    ''' Number of records CopyDataForReceive parses and number of grid rows SetRowsAndColsNum sets.
    ''' </summary>
    Protected m_intTotalDevicesForRead As Short
    ''' <summary>
    ''' Temp_On of the SET_TEMPERATURE record in controller units, captured at receive time as the
    ''' upper limit for Heat and RadiantLow On values; it stays 0 until such a record is received.
    ''' </summary>
    Protected Set_Temp_On As Single

    ''' <summary>
    ''' Column indexes for memory versions below 17, six columns.
    ''' </summary>
    Protected Enum COULMNS_NAME As Integer
        DEVICE = 0
        ONN
        OFF
        MIN_VENT
        TUNNEL
        OPTIONN
    End Enum
    ''' <summary>
    ''' Layout from memory version 17: NATURAL is inserted at index 4, which shifts TUNNEL and
    ''' OPTIONN right by one. DEVICE, ONN, OFF and MIN_VENT keep the same indexes as in
    ''' COULMNS_NAME, so shared code may use either enum for them.
    ''' </summary>
    Protected Enum COULMNS_NAME_NATURAL As Integer
        DEVICE = 0
        ONN
        OFF
        MIN_VENT
        NATURAL
        TUNNEL
        OPTIONN
    End Enum

    Public Sub New()
        ' Command 247 identifies this table to the base class, and the table size is read from the
        ' controller rather than fixed.
        MyBase.m_intTableCommandID = 247
        MyBase.enable_send_to = True
        MyBase.m_boolReadTableSizeFromController = True
    End Sub


    ''' <summary>
    ''' Sets the record size and counts the records the controller table holds, from program setup
    ''' and connected devices; this must run before CopyDataForReceive and SetRowsAndColsNum, which
    ''' both use the count.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A UInteger key, two Singles and two Bytes come to 4+4+4+1+1 = 14 in their .NET sizes,
        ' which are the five fields read per record.
        m_intRecordSize = 14 '6+8

        ' The count starts with one row that does not come from a device group, and each enabled
        ' ventilation mode adds one more. For example, with tunnel ventilation on, 2 analog stir
        ' fans and 1 analog heater on a version below 17, the count is 1+1+2+1 = 5.
        m_intTotalDevicesForRead = 1
        If m_objProgramSetup.TunnelVentilation = YES_NO.YES Then m_intTotalDevicesForRead += 1
        ' Only devices connected as ANALOG are counted in each named group; these group names are
        ' the ones CopyDataForReceive matches against.
        m_intTotalDevicesForRead += CShort(
            m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("StirFan", TypeOfIO.ANALOG) +
            m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("TunnelFan", TypeOfIO.ANALOG) +
            m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", TypeOfIO.ANALOG))

        m_intTotalDevicesForRead += CShort(m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Heat", TypeOfIO.ANALOG))
        m_intTotalDevicesForRead += CShort(m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("RadiantLow", TypeOfIO.ANALOG))
        m_intTotalDevicesForRead += CShort(m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("CoolPad", TypeOfIO.ANALOG))
        m_intTotalDevicesForRead += CShort(m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Fogger", TypeOfIO.ANALOG))
        ' Curtain rows and the natural-setting row are counted only from memory version 17, which
        ' matches the extra column set in SetRowsAndColsNum.
        If Not MyBase.MemoryVersion < 17 Then
            m_intTotalDevicesForRead += CShort(m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("CurtainOpen", TypeOfIO.ANALOG))
            If m_objProgramSetup.NaturalVentilation = YES_NO.YES Then m_intTotalDevicesForRead += 1
        End If

    End Sub


    ''' <summary>
    ''' Parses m_intTotalDevicesForRead fixed-layout records from conv_buf and appends one record
    ''' per entry, deriving its display text and UI flags from the device key. The read order key,
    ''' On, Off, Mode, Option must stay identical to CopyDataForTransmit.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()

        ' Position in conv_buf, starting at 1. It is passed to every ElementConverterA call and
        ' never changed by this method itself, so moving from one record to the next relies on the
        ' converter.
        Dim len As Integer = 1
        Dim deviceGroupKey As UInteger

        Try

            Dim Device_name As String = ""
            Dim dev_type As DeviceIOType
            For i As Integer = 0 To m_intTotalDevicesForRead - 1

                ' A fresh struct resets flags and names, so a record whose name matches no case
                ' below is added with them blank.
                m_ObjTempTimer = New TempTimerStruct   'clear struct

                ' The key is read into a local first because the name lookup and the
                ' device-manager calls below also need it.
                Utilities.ElementConverterA(conv_buf, deviceGroupKey, DataDirection.FromByteArray, len)
                m_ObjTempTimer.Device = deviceGroupKey

                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Temp_On, DataDirection.FromByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Temp_Of, DataDirection.FromByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Mode, DataDirection.FromByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Ooption, DataDirection.FromByteArray, len)

                ' Special rows use fixed keys that depend on memory version: 46 and 48 for
                ' versions 1 to 10, 100 and 102 for 11 to 15, and 100, 101 and 102 for any other
                ' value, including 0. All other keys are resolved to a group name through the
                ' device manager.
                Select Case m_intMemoryVersion
                    Case 1 To 10
                        Select Case deviceGroupKey
                            Case 46 : Device_name = "SET_TEMPERATURE"
                            Case 48 : Device_name = "TUNNEL_SETTING"
                            Case Else : Device_name = m_objDevicesGroupsManager.GroupKeyName(deviceGroupKey)
                        End Select
                    Case 11 To 15
                        Select Case deviceGroupKey
                            Case 100 : Device_name = "SET_TEMPERATURE"
                            Case 102 : Device_name = "TUNNEL_SETTING"
                            Case Else : Device_name = m_objDevicesGroupsManager.GroupKeyName(deviceGroupKey)
                        End Select
                    Case Else
                        Select Case deviceGroupKey
                            Case 100 : Device_name = "SET_TEMPERATURE"
                            Case 101 : Device_name = "NATURAL_SETTING"
                            Case 102 : Device_name = "TUNNEL_SETTING"
                            Case Else : Device_name = m_objDevicesGroupsManager.GroupKeyName(deviceGroupKey)
                        End Select
                End Select

                ' The name decides the row's grid controls: CheckBox1 enables the mode columns and
                ' ComboBox enables the option column.
                Select Case Device_name
                    Case "StirFan", "TunnelFan", "ExhaustFan", "CoolPad", "Fogger"

                        m_ObjTempTimer.CheckBox1 = True
                        m_ObjTempTimer.CheckBox2 = True
                        m_ObjTempTimer.ComboBox = True
                        dev_type = m_objDevicesGroupsManager.GroupIOType(deviceGroupKey)
                        ' Digital-with-feedback devices get a leading "* " and the rest get two
                        ' spaces; a group shown as Fan with device number 3 becomes "* Fan 3".
                        If dev_type = DeviceIOType.DIGITAL_WITH_FEEDBACK Then
                            m_ObjTempTimer.DeviceName_Num =
                                "* " + m_objDevicesGroupsManager.GroupNameForDisplay(deviceGroupKey).ToString() + " " + CStr(CInt(m_objDevicesGroupsManager.DeviceNumber(deviceGroupKey)))
                        Else
                            m_ObjTempTimer.DeviceName_Num =
                                "  " + m_objDevicesGroupsManager.GroupNameForDisplay(deviceGroupKey).ToString() + " " + CStr(CInt(m_objDevicesGroupsManager.DeviceNumber(deviceGroupKey)))
                        End If
                        m_ObjTempTimer.DeviceName = Device_name

                    Case "Heat", "RadiantLow"
                        m_ObjTempTimer.CheckBox1 = False
                        m_ObjTempTimer.CheckBox2 = False
                        m_ObjTempTimer.ComboBox = False
                        m_ObjTempTimer.DeviceName_Num =
                            "  " + m_objDevicesGroupsManager.GroupNameForDisplay(deviceGroupKey).ToString() + " " + CStr(CInt(m_objDevicesGroupsManager.DeviceNumber(deviceGroupKey)))
                        m_ObjTempTimer.DeviceName = Device_name
                    Case "CurtainOpen"
                        ' Curtains get flags and names only from memory version 17; below that the
                        ' record keeps the blank defaults of the fresh struct.
                        If MyBase.MemoryVersion >= 17 Then
                            m_ObjTempTimer.CheckBox1 = True
                            m_ObjTempTimer.CheckBox2 = True
                            m_ObjTempTimer.ComboBox = False
                            m_ObjTempTimer.DeviceName_Num =
                                "  " + m_objDevicesGroupsManager.GroupNameForDisplay(deviceGroupKey).ToString() + " " + CStr(CInt(m_objDevicesGroupsManager.DeviceNumber(deviceGroupKey)))
                            m_ObjTempTimer.DeviceName = Device_name
                        End If
                    Case "SET_TEMPERATURE"
                        m_ObjTempTimer.CheckBox1 = False
                        m_ObjTempTimer.CheckBox2 = False
                        m_ObjTempTimer.ComboBox = False
                        m_ObjTempTimer.DeviceName = "SET_TEMPERATURE"
                        m_ObjTempTimer.DeviceName_Num = "  SET TEMPERATURE"
                        ' The set temperature is kept for ValueValidation, which caps Heat and
                        ' RadiantLow On values at it.
                        Set_Temp_On = m_ObjTempTimer.Temp_On
                    Case "TUNNEL_SETTING"

                        m_ObjTempTimer.CheckBox1 = False
                        m_ObjTempTimer.CheckBox2 = False
                        m_ObjTempTimer.ComboBox = False
                        m_ObjTempTimer.DeviceName = "TUNNEL_SETTING"
                        m_ObjTempTimer.DeviceName_Num = "  TUNNEL SETTING"

                    Case "NATURAL_SETTING"


                        m_ObjTempTimer.CheckBox1 = False
                        m_ObjTempTimer.CheckBox2 = False
                        m_ObjTempTimer.ComboBox = False
                        m_ObjTempTimer.DeviceName = "NATURAL_SETTING"
                        m_ObjTempTimer.DeviceName_Num = "  NATURAL SETTING"

                End Select
                ' Records are appended in buffer order, which keeps list index equal to grid row.
                m_listObjTempTimer.Add(m_ObjTempTimer)
            Next

        Catch ex As Exception
            ' The exception is rethrown as is; records parsed before the failure stay in the list.
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Serialises every list record back into conv_buf in the receive order key, On, Off, Mode,
    ''' Option; the number of records written is the list count, not m_intTotalDevicesForRead.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()

        Dim len As Integer = 1
        Try
            For i As Integer = 0 To m_listObjTempTimer.Count - 1
                m_ObjTempTimer = m_listObjTempTimer(i)
                ' The key goes out as Integer, and CInt throws OverflowException for a UInteger
                ' above Integer.MaxValue.
                Dim deviceGroupKey As Integer = CInt(m_ObjTempTimer.Device)
                Utilities.ElementConverterA(conv_buf, deviceGroupKey, DataDirection.ToByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Temp_On, DataDirection.ToByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Temp_Of, DataDirection.ToByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Mode, DataDirection.ToByteArray, len)
                Utilities.ElementConverterA(conv_buf, m_ObjTempTimer.Ooption, DataDirection.ToByteArray, len)

            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Styles the sized grid: column 0 is locked and left-aligned, headers come from language
    ''' resources for the active layout, and each row's cells become checkboxes, become combos or
    ''' are locked, according to its DeviceName.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

        For i = 1 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        'Sets the headers of the Table datagrid columns
        For i = 0 To m_intTableTotalColumns - 1
            ' From memory version 17 the header keys PP_TempTimerHeaderNew0 to 6 are used,
            ' otherwise PP_TempTimerHeader0 to 5, giving one key per column index.
            If Not MyBase.MemoryVersion < 17 Then
                dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Language("PP_TempTimerHeaderNew" + CStr(i)))
            Else

                dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Language("PP_TempTimerHeader" + CStr(i)))
            End If
        Next

        ' ONN and OFF have the same indexes in both enums, so these formats work for either
        ' layout; values show one decimal, e.g. 21.27 as 21.3.
        dg_display.ColumnFormat(COULMNS_NAME.ONN) = "{0:0.0}"
        dg_display.ColumnFormat(COULMNS_NAME.OFF) = "{0:0.0}"

        If Not MyBase.MemoryVersion < 17 Then

            Try


            ' Row index equals list index; with an empty list, 0 To -1 runs no iterations.
            For row As Short = 0 To CShort(m_listObjTempTimer.Count - 1)

                Select Case m_listObjTempTimer(row).DeviceName

                    Case "StirFan", "TunnelFan", "ExhaustFan"
                        ' Fans get an option combo and checkboxes in all three mode columns. Their
                        ' resource keys end in 0 and 1, the same suffixes
                        ' ConvertDataFromStructureToDataTable builds from Ooption.
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.OPTIONN) = New DataGridViewComboBoxCell

                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.MIN_VENT) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.NATURAL) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.TUNNEL) = New DataGridViewCheckBoxCell
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboFan0")
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboFan1")
                    Case "CoolPad", "Fogger"

                        ' CoolPad and Fogger get six options, with keys PP_TempTimerComboOther0 to
                        ' 5.
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.OPTIONN) = New DataGridViewComboBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.MIN_VENT) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.NATURAL) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.TUNNEL) = New DataGridViewCheckBoxCell
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther0")
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther1")
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther2")
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther3")
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther4")
                        dg_display.ComboCellList(row, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther5")
                    Case "Heat", "RadiantLow"
                        ' Heaters have no mode or option settings, so those cells are locked and
                        ' only On and Off stay editable.
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.NATURAL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.OPTIONN).ReadOnly = True
                    Case "CurtainOpen"
                        ' Curtains get mode checkboxes but no option combo, which matches the
                        ' ComboBox = False set in CopyDataForReceive.
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.MIN_VENT) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.NATURAL) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME_NATURAL.TUNNEL) = New DataGridViewCheckBoxCell
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.OPTIONN).ReadOnly = True
                    Case "SET_TEMPERATURE"

                        ' The set temperature row is display only, with even On and Off locked;
                        ' ValueValidation has no case for it either.
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.ONN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.OFF).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.NATURAL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.OPTIONN).ReadOnly = True

                    Case "NATURAL_SETTING"
                        ' Natural and tunnel setting rows accept only On and Off values.
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.NATURAL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.OPTIONN).ReadOnly = True
                    Case "TUNNEL_SETTING"
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.NATURAL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME_NATURAL.OPTIONN).ReadOnly = True
                End Select

            Next
            Catch ex As Exception
                Throw
            End Try
        Else


            Try


            For row As Short = 0 To CShort(m_listObjTempTimer.Count - 1)

                ' In the older layout there is no Natural column, and rows named CurtainOpen or
                ' NATURAL_SETTING have no case here, so their cells keep the default presentation.
                Select Case m_listObjTempTimer(row).DeviceName

                    Case "StirFan", "TunnelFan", "ExhaustFan"
                        dg_display.CellPresentation(row, COULMNS_NAME.OPTIONN) = New DataGridViewComboBoxCell

                        dg_display.CellPresentation(row, COULMNS_NAME.MIN_VENT) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME.TUNNEL) = New DataGridViewCheckBoxCell
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboFan0")
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboFan1")
                    Case "CoolPad", "Fogger"

                        dg_display.CellPresentation(row, COULMNS_NAME.OPTIONN) = New DataGridViewComboBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME.MIN_VENT) = New DataGridViewCheckBoxCell
                        dg_display.CellPresentation(row, COULMNS_NAME.TUNNEL) = New DataGridViewCheckBoxCell
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther0")
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther1")
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther2")
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther3")
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther4")
                        dg_display.ComboCellList(row, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther5")
                    Case "Heat", "RadiantLow"
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.OPTIONN).ReadOnly = True

                    Case "SET_TEMPERATURE"

                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.ONN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.OFF).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.OPTIONN).ReadOnly = True

                    Case "TUNNEL_SETTING"
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.MIN_VENT).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.TUNNEL).ReadOnly = True
                        dg_display.TheDataGrid.Rows(row).Cells(COULMNS_NAME.OPTIONN).ReadOnly = True
                End Select

            Next
            Catch ex As Exception
                Throw
            End Try

        End If

        Return True
    End Function

    ''' <summary>
    ''' Rows follow the count from InitializeTable; 7 and 6 are the member counts of
    ''' COULMNS_NAME_NATURAL and COULMNS_NAME.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_intTotalDevicesForRead
        If Not MyBase.MemoryVersion < 17 Then
            m_intTableTotalColumns = 7
        Else
            m_intTableTotalColumns = 6
        End If
    End Sub

    ''' <summary>
    ''' Fills the data table from the records, converting controller temperatures with TempToView
    ''' and unpacking Mode and Ooption; the two branches differ only in the Natural column.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            If Not MyBase.MemoryVersion < 17 Then

                For i As Short = 0 To CShort(m_listObjTempTimer.Count - 1)
                    dg_table.Item(i, COULMNS_NAME_NATURAL.DEVICE) = m_listObjTempTimer(i).DeviceName_Num
                    dg_table.Item(i, COULMNS_NAME_NATURAL.ONN) = MyBase.TempToView(m_listObjTempTimer(i).Temp_On)

                    If m_listObjTempTimer(i).DeviceName = "SET_TEMPERATURE" Then
                        ' The set temperature row has no Off value, so its cell is blank;
                        ' UpdateStruct turns a blank Off back into 0.
                        dg_table.Item(i, COULMNS_NAME_NATURAL.OFF) = ""
                    Else
                        dg_table.Item(i, COULMNS_NAME_NATURAL.OFF) = MyBase.TempToView(m_listObjTempTimer(i).Temp_Of)
                    End If


                    If m_listObjTempTimer(i).CheckBox1 Then
                        ' Each mode cell receives the masked byte, not a Boolean: Mode 6 gives
                        ' MIN_VENT 0, NATURAL 2 and TUNNEL 4.
                        dg_table.Item(i, COULMNS_NAME_NATURAL.MIN_VENT) = (m_listObjTempTimer(i).Mode And CByte(1))
                        dg_table.Item(i, COULMNS_NAME_NATURAL.NATURAL) = (m_listObjTempTimer(i).Mode And CByte(2))
                        dg_table.Item(i, COULMNS_NAME_NATURAL.TUNNEL) = (m_listObjTempTimer(i).Mode And CByte(4))
                    Else
                        ' Rows without mode checkboxes get blank cells, which UpdateStruct reads
                        ' as unset.
                        dg_table.Item(i, COULMNS_NAME_NATURAL.MIN_VENT) = ""
                        dg_table.Item(i, COULMNS_NAME_NATURAL.NATURAL) = ""
                        dg_table.Item(i, COULMNS_NAME_NATURAL.TUNNEL) = ""
                    End If


                    If m_listObjTempTimer(i).ComboBox Then
                        Select Case m_listObjTempTimer(i).DeviceName
                            Case "StirFan", "TunnelFan", "ExhaustFan"
                                ' The option text is found by appending Ooption to the resource
                                ' key; Ooption 3 on a CoolPad gives PP_TempTimerComboOther3, and
                                ' fans use the Fan keys.
                                dg_table.Item(i, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboFan" + CStr(m_listObjTempTimer(i).Ooption))
                            Case Else
                                dg_table.Item(i, COULMNS_NAME_NATURAL.OPTIONN) = Language("PP_TempTimerComboOther" + CStr(m_listObjTempTimer(i).Ooption))
                        End Select

                    Else
                        dg_table.Item(i, COULMNS_NAME_NATURAL.OPTIONN) = ""
                    End If

                Next
            Else


                For i As Short = 0 To CShort(m_listObjTempTimer.Count - 1)
                    dg_table.Item(i, COULMNS_NAME.DEVICE) = m_listObjTempTimer(i).DeviceName_Num
                    dg_table.Item(i, COULMNS_NAME.ONN) = MyBase.TempToView(m_listObjTempTimer(i).Temp_On)
                    If m_listObjTempTimer(i).DeviceName = "SET_TEMPERATURE" Then
                        dg_table.Item(i, COULMNS_NAME.OFF) = ""
                    Else
                        dg_table.Item(i, COULMNS_NAME.OFF) = MyBase.TempToView(m_listObjTempTimer(i).Temp_Of)
                    End If
                    If m_listObjTempTimer(i).CheckBox1 Then
                        dg_table.Item(i, COULMNS_NAME.MIN_VENT) = (m_listObjTempTimer(i).Mode And CByte(1))
                        dg_table.Item(i, COULMNS_NAME.TUNNEL) = (m_listObjTempTimer(i).Mode And CByte(4))
                    Else
                        dg_table.Item(i, COULMNS_NAME.MIN_VENT) = ""
                        dg_table.Item(i, COULMNS_NAME.TUNNEL) = ""
                    End If
                    If m_listObjTempTimer(i).ComboBox Then


                        Select Case m_listObjTempTimer(i).DeviceName
                            Case "StirFan", "TunnelFan", "ExhaustFan"
                                dg_table.Item(i, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboFan" + CStr(m_listObjTempTimer(i).Ooption))
                            Case Else
                                dg_table.Item(i, COULMNS_NAME.OPTIONN) = Language("PP_TempTimerComboOther" + CStr(m_listObjTempTimer(i).Ooption))
                        End Select

                    Else
                        dg_table.Item(i, COULMNS_NAME.OPTIONN) = ""
                    End If

                Next
            End If

            ' Refreshes help_array through the base class; ValueValidation reads it back as the
            ' last accepted values.
            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the edited grid back into the records row by row, converting temperatures with
    ''' TempToTransmit and packing the checkbox columns into Mode; the records are what
    ''' CopyDataForTransmit later serialises.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim mode As Byte = 0
        Try
            If Not MyBase.MemoryVersion < 17 Then
                For i As Short = 0 To CShort(m_listObjTempTimer.Count - 1)

                    ' The List indexer returns a copy of the structure, so the record is taken
                    ' out, changed and put back with Insert at the same index, which keeps row
                    ' order.
                    m_ObjTempTimer = m_listObjTempTimer(i)
                    m_listObjTempTimer.RemoveAt(i)

                    m_ObjTempTimer.Temp_On = MyBase.TempToTransmit(CSng(dg_table.Item(i, COULMNS_NAME_NATURAL.ONN)))
                    ' A blank Off cell, as on the set temperature row, is stored as 0.
                    If dg_table.Item(i, COULMNS_NAME_NATURAL.OFF) <> "" Then
                        m_ObjTempTimer.Temp_Of = MyBase.TempToTransmit(CSng(dg_table.Item(i, COULMNS_NAME_NATURAL.OFF)))
                    Else
                        m_ObjTempTimer.Temp_Of = 0
                    End If


                    ' A mode cell counts as set unless it holds "False" or is blank. MIN_VENT adds
                    ' 1, NATURAL 2 and TUNNEL 4, so ticking MIN_VENT and TUNNEL gives 5.
                    mode = 0
                    If dg_table.Item(i, COULMNS_NAME_NATURAL.MIN_VENT) <> "False" And dg_table.Item(i, COULMNS_NAME_NATURAL.MIN_VENT) <> "" Then mode = CByte(1)
                    If dg_table.Item(i, COULMNS_NAME_NATURAL.NATURAL) <> "False" And dg_table.Item(i, COULMNS_NAME_NATURAL.NATURAL) <> "" Then mode += CByte(2)
                    If dg_table.Item(i, COULMNS_NAME_NATURAL.TUNNEL) <> "False" And dg_table.Item(i, COULMNS_NAME_NATURAL.TUNNEL) <> "" Then mode += CByte(4)
                    m_ObjTempTimer.Mode = mode
                    ' When the option cell has text, the number comes from dg_display's item
                    ' rather than the table text; a blank option stores 0.
                    If dg_table.Item(i, COULMNS_NAME_NATURAL.OPTIONN) <> "" Then
                        m_ObjTempTimer.Ooption = CByte(dg_display.Item(i, COULMNS_NAME_NATURAL.OPTIONN))
                    Else
                        m_ObjTempTimer.Ooption = 0
                    End If

                    ' Inserting at i keeps the next iteration's index pointing at the next row.
                    m_listObjTempTimer.Insert(i, m_ObjTempTimer)

                Next


            Else

                For i As Short = 0 To CShort(m_listObjTempTimer.Count - 1)

                    m_ObjTempTimer = m_listObjTempTimer(i)
                    m_listObjTempTimer.RemoveAt(i)


                    m_ObjTempTimer.Temp_On = MyBase.TempToTransmit(CSng(dg_table.Item(i, COULMNS_NAME.ONN)))
                    If dg_table.Item(i, COULMNS_NAME.OFF) <> "" Then
                        m_ObjTempTimer.Temp_Of = MyBase.TempToTransmit(CSng(dg_table.Item(i, COULMNS_NAME.OFF)))
                    Else
                        m_ObjTempTimer.Temp_Of = 0
                    End If


                    ' With no Natural column, Mode becomes only 0, 1, 4 or 5, so any bit 2
                    ' received from the controller is cleared on write-back.
                    If dg_table.Item(i, COULMNS_NAME.MIN_VENT) <> "False" And dg_table.Item(i, COULMNS_NAME.MIN_VENT) <> "" Then
                        If dg_table.Item(i, COULMNS_NAME.TUNNEL) <> "False" And dg_table.Item(i, COULMNS_NAME.TUNNEL) <> "" Then
                            m_ObjTempTimer.Mode = 5
                        Else
                            m_ObjTempTimer.Mode = 1
                        End If
                    Else
                        If dg_table.Item(i, COULMNS_NAME.TUNNEL) <> "False" And dg_table.Item(i, COULMNS_NAME.TUNNEL) <> "" Then
                            m_ObjTempTimer.Mode = 4
                        Else
                            m_ObjTempTimer.Mode = 0
                        End If
                    End If
                    If dg_table.Item(i, COULMNS_NAME.OPTIONN) <> "" Then
                        m_ObjTempTimer.Ooption = CByte(dg_display.Item(i, COULMNS_NAME.OPTIONN))
                    Else
                        m_ObjTempTimer.Ooption = 0
                    End If

                    m_listObjTempTimer.Insert(i, m_ObjTempTimer)

                Next
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Checks one edited cell against limits that depend on the row's device and on memory version,
    ''' reverting it from help_array when invalid. An accepted On value may also move the same row's
    ''' Off cell and its help_array entry.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0
        ' Minimum gap kept between On and Off: 0.3 converted through DiffToView into display
        ' units.
        Dim Active_Diff As Object = DiffToView(0.3!)
        Dim cellValue As Object = dg_table.Item(row_num, col_num)

        ' Checkbox and option columns need no range check: columns 3 to 6 from version 17, and 3
        ' to 5 before.
        If Not MyBase.MemoryVersion < 17 Then
            If col_num = 3 Or col_num = 4 Or col_num = 5 Or col_num = 6 Then Exit Sub
        Else
            If col_num = 3 Or col_num = 4 Or col_num = 5 Then Exit Sub
        End If

        ' An emptied cell is reverted to its last accepted value.
        If cellValue.ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case m_listObjTempTimer(row_num).DeviceName

            ' For these rows Off must sit at least Active_Diff below On.
            Case "StirFan", "TunnelFan", "ExhaustFan", "CoolPad", "Fogger", "CurtainOpen"
                Select Case col_num

                    Case 1  'Temp On
                        ' From memory version 25 the lowest On is TempToView(0.8), before that
                        ' TempToView(0.5); the highest is TempToView(50).
                        If Not MyBase.MemoryVersion < 25 Then
                            min = MyBase.TempToView(0.8!)
                        Else
                            min = MyBase.TempToView(0.5!)
                        End If

                        max = MyBase.TempToView(50)

                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            ' If Off is at or above On plus the gap, Off is pulled down to On
                            ' minus the gap and also accepted: with a gap of 0.3, On 20 and Off
                            ' 25, Off becomes 19.7.
                            If (Val(dg_table.Item(row_num, col_num)) + Active_Diff) <= Val(dg_table.Item(row_num, 2)) Then
                                dg_table.Item(row_num, 2) = cellValue - Active_Diff  'Adjustment to Off Temp
                                help_array(row_num, 2) = dg_table.Item(row_num, 2)
                            End If
                            help_array(row_num, col_num) = cellValue
                        End If
                    Case 2  'Temp Off
                        min = MyBase.TempToView(0.5!)
                        ' Off ranges from TempToView(0.5) up to On minus the gap, so On 25 with a
                        ' gap of 0.3 allows at most 24.7.
                        max = Val(dg_table.Item(row_num, 1)) - Active_Diff
                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        End If

                End Select
            ' Heat and RadiantLow work the other way round: Off must be at least the gap above On,
            ' and On may not exceed the received set temperature.
            Case "Heat", "RadiantLow"
                Select Case col_num
                    Case 2  'Temp Off
                        ' With On 20 and a gap of 0.3 the smallest Off is 20.3; the largest is
                        ' TempToView(50).
                        min = Val(dg_table.Item(row_num, 1)) + Active_Diff

                        max = MyBase.TempToView(50)

                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        End If

                    Case 1  'Temp On
                        If Not MyBase.MemoryVersion < 25 Then
                            min = MyBase.TempToView(0.8!)
                        Else
                            min = MyBase.TempToView(0.5!)
                        End If
                        ' Set_Temp_On is the value captured in CopyDataForReceive; UpdateStruct
                        ' does not refresh it.
                        max = MyBase.TempToView(Set_Temp_On)
                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            ' If On is at or above Off plus the gap, Off is pushed up to On plus
                            ' the gap: On 22 with Off 21 and a gap of 0.3 gives Off 22.3.
                            If Val(dg_table.Item(row_num, col_num)) >= (Val(dg_table.Item(row_num, 2)) + Active_Diff) Then
                                dg_table.Item(row_num, 2) = Val(cellValue) + Active_Diff  'Adjustment to Off Temp
                                help_array(row_num, 2) = dg_table.Item(row_num, 2)
                            End If
                            help_array(row_num, col_num) = cellValue
                        End If
                End Select

            ' Tunnel setting rows use the same On and Off limits and Off adjustment as the fan
            ' rows.
            Case "TUNNEL_SETTING"

                Select Case col_num
                    Case 1  'Temp On
                        If Not MyBase.MemoryVersion < 25 Then
                            min = MyBase.TempToView(0.8!)
                        Else
                            min = MyBase.TempToView(0.5!)
                        End If

                        max = MyBase.TempToView(50)
                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        Else


                            If (Val(dg_table.Item(row_num, col_num)) + Active_Diff) <= Val(dg_table.Item(row_num, 2)) Then
                                dg_table.Item(row_num, 2) = cellValue - Active_Diff  'Adjustment to Off Temp
                                help_array(row_num, 2) = dg_table.Item(row_num, 2)
                            End If
                            help_array(row_num, col_num) = cellValue
                        End If
                    Case 2  'Temp Off
                        min = MyBase.TempToView(0.5!)

                        max = Val(dg_table.Item(row_num, 1)) - Active_Diff
                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        End If
                End Select


            ' Same rules as TUNNEL_SETTING; SET_TEMPERATURE and any unmatched name get no check at
            ' all.
            Case "NATURAL_SETTING"

                Select Case col_num
                    Case 1  'Temp On
                        If Not MyBase.MemoryVersion < 25 Then
                            min = MyBase.TempToView(0.8!)
                        Else
                            min = MyBase.TempToView(0.5!)
                        End If

                        max = MyBase.TempToView(50)
                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        Else


                            If (Val(dg_table.Item(row_num, col_num)) + Active_Diff) <= Val(dg_table.Item(row_num, 2)) Then
                                dg_table.Item(row_num, 2) = cellValue - Active_Diff  'Adjustment to Off Temp
                                help_array(row_num, 2) = dg_table.Item(row_num, 2)
                            End If
                            help_array(row_num, col_num) = cellValue
                        End If
                    Case 2  'Temp Off
                        min = MyBase.TempToView(0.5!)

                        max = Val(dg_table.Item(row_num, 1)) - Active_Diff
                        If Not CheckMinMaxValue(cellValue, min, max) Then
                            ShowMinMaxMsg(CStr(Language("PB_Message5")), min, max)
                            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                        End If
                End Select

        End Select

    End Sub

End Class
