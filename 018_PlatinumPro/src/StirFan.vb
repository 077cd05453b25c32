' Builds a six-row stir fan table in which each row is one level record of 15 fan-mode bytes and 4
' variable-speed bytes. Each installed stir fan is shown as a mode icon and each variable-speed
' fan as a number. InitializeTable maps stir fans first, then variable fans, to grid columns and
' to byte positions in the record. CopyData fills the six records, and PrepareGridForDisplay adds
' the fan columns once and then fills their cells from those maps. StirFanBroiler and
' StirFanLayers only inherit this behaviour.
Option Explicit On

Imports DalnoMex
Imports Ralsator.modConsts
Imports PlatinumPro.modCommonVariables

Public Class HK_StirFanBase
    Inherits cPlatinumProTable

    ''' <summary>
    ''' ReDim takes upper bounds, so New(14, 3) yields 15 fan-mode bytes and 4 variable-speed bytes,
    ''' matching TOTAL_STIR_FANS and TOTAL_VAR_STIR.
    ''' </summary>
    Private Structure RecordData_Struct
        Dim FanModes() As Byte
        Dim VariableStirFan() As Byte
        Public Sub New(TotalFans As Integer, TotalVarSpeedFans As Integer)
            ReDim FanModes(TotalFans)
            ReDim VariableStirFan(TotalVarSpeedFans)
        End Sub
    End Structure
    Private Enum StirFanWorkingMode As Integer
        None = 0
        Cycle = 1
        CycleOn = 2
        CycleOff = 3
    End Enum
    ''' <summary>
    ''' Their order sets the image index: mode byte 0 shows Vent1 and mode byte 3 shows Vent4.
    ''' </summary>
    Private FanModeIcons() As Icon = {New Icon(SkinFolder & "\CommonIcons\Vent1.ico"),
                        New Icon(SkinFolder & "\CommonIcons\Vent2.ico"),
                        New Icon(SkinFolder & "\CommonIcons\Vent3.ico"),
                        New Icon(SkinFolder & "\CommonIcons\Vent4.ico")}
    Private FanModeImages As New ImageList
    Private m_objListAllLevelsData As New List(Of RecordData_Struct)
    Private m_structLevelCompleteInfo As Object
    Private Const TOTAL_VAR_STIR As Byte = 4
    Private Const TOTAL_STIR_FANS As Byte = 15
    Private Const TOTAL_ROWS As Integer = 6
    Private m_boolFirstLoad As Boolean = True
    Protected m_listEnumExistStirFans As New List(Of Object)
    Protected m_listEnumExistVarSpeed As New List(Of Analog_Outputs)
    Protected m_ListIntExistVarSpeedFanColumnsIdx As New List(Of Byte)
    Protected m_ListIntExistFanColumnsIdx As New List(Of Byte)
    Protected m_intSpeedVarStartColumn As Integer
    Protected m_listIntExistStirFanIndexInLevelArray As New List(Of Byte)
    Protected m_listIntExistVarFanIndexInLevelArray As New List(Of Byte)
    Protected m_intStirFanList As New List(Of Object)
    Protected m_intVarFanList As New List(Of Object)
    Protected m_intNofInstalledStirFan As Integer
    Protected m_intNofInstalledVarFan As Integer

    Public Sub New()
        m_intTableCommandID = 162
        _ShowColumnsHeader = True
        For i As Short = 0 To 3
            FanModeImages.Images.Add(FanModeIcons(i))
        Next i
        ' A temporary record is created only so that SizeOf can measure it, giving 19 bytes of
        ' array content per level; it is then released.
        m_structLevelCompleteInfo = New RecordData_Struct(14, 3)
        m_intRecordSize = Utilities.SizeOf(m_structLevelCompleteInfo)
        m_structLevelCompleteInfo = Nothing
        ' Keeps the variable-fan IDs in group order, and GetExistVarSpeedFans later finds each
        ' fan's byte slot by its position in this list.
        For i As Byte = 0 To m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True).Count - 1

            m_intVarFanList.Add(m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True)(i))
        Next

        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The order matters, because variable-fan columns continue from the last stir fan column.
        ' That needs at least one installed stir fan, or the lookup of the last column fails.
        ' These lists are only appended to, never cleared.
        GetActualDevices()
        GetExistVarSpeedFans()
    End Sub
    Protected Overridable Sub GetActualDevices()
        Dim devicesIndex As Integer
        Dim rowindex As Byte = 1
        For i As Short = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("StirFan", CType(1, TypeOfIO))
            m_intStirFanList.Add(m_objDevicesGroupsManager.DeviceNumber(i))
        Next
        ' Only relays present in _RelaysLayout get a column. Columns count from 1 because column 0
        ' holds the level label: if only fans 1 and 3 exist, they get columns 1 and 2.
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("StirFan", CType(1, TypeOfIO))
            If Utilities.RelayExist(_RelaysLayout, i) Then
                ' This position selects the FanModes byte for this fan when cells are filled.
                devicesIndex = Utilities.RelayIndex(m_intStirFanList.ToArray, i)
                m_listIntExistStirFanIndexInLevelArray.Add(CByte(devicesIndex))
                m_listEnumExistStirFans.Add(i)
                m_ListIntExistFanColumnsIdx.Add(rowindex)
                rowindex += 1S
            End If
        Next
        m_intNofInstalledStirFan = m_listIntExistStirFanIndexInLevelArray.Count
    End Sub
    Private Sub GetExistVarSpeedFans()
        Dim devices_index As Integer
        ' With stir fan columns 1 to 5, the first variable fan lands in column 6.
        Dim rowindex As Byte = m_ListIntExistFanColumnsIdx(m_ListIntExistFanColumnsIdx.Count - 1) + 1

        For i As Byte = 0 To m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True).Count - 1
            If m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True).Contains(m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True)(i)) Then
                devices_index = Utilities.RelayIndex(m_intVarFanList.ToArray, m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True)(i))
                m_listIntExistVarFanIndexInLevelArray.Add(CByte(devices_index))
                ' The analog output is offset from VARIABLE_STIR_FAN_1 by the device number, so
                ' device 1 maps to VARIABLE_STIR_FAN_1 itself.
                m_listEnumExistVarSpeed.Add(CType(Analog_Outputs.VARIABLE_STIR_FAN_1 - 1 + m_objDevicesGroupsManager.DeviceNumber(m_objDevicesGroupsManager.GroupDevicesIDs("VarStirFan", CType(1, TypeOfIO), True)(i)), Analog_Outputs))
                m_ListIntExistVarSpeedFanColumnsIdx.Add(rowindex)
                rowindex += 1S
            End If
        Next
        m_intNofInstalledVarFan = m_listIntExistVarFanIndexInLevelArray.Count

    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim ii As Integer
        Dim i As Integer = 1
        Dim j As Integer
        Try
            m_objListAllLevelsData.Clear()
            ' Each of the six levels reads 15 mode bytes and then 4 speed bytes through the shared
            ' counter i. The buffer layout is therefore fixed by this order. Errors are logged and
            ' then rethrown.
            For ii = 0 To TOTAL_ROWS - 1
                m_structLevelCompleteInfo = New RecordData_Struct(14, 3)
                For j = 0 To 14
                    Utilities.ElementConverterA(conv_buf, m_structLevelCompleteInfo.FanModes(j), data_direction, i)
                Next
                For j = 0 To 3
                    Utilities.ElementConverterA(conv_buf, m_structLevelCompleteInfo.VariableStirFan(j), data_direction, i)
                Next
                m_objListAllLevelsData.Add(CType(m_structLevelCompleteInfo, RecordData_Struct))
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("HK_StirFan", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim index As Integer = 1
        Dim i As Integer
        Dim j As Integer
        If m_boolFirstLoad Then
            ' Passing one less than the fan count makes AddImageAndCalculatedDataCellsToGrid add
            ' exactly one column per installed fan, because its loop is inclusive.
            j = m_intNofInstalledStirFan + m_intNofInstalledVarFan - 1
            AddImageAndCalculatedDataCellsToGrid(dg_display, j)
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).HeaderText = ""
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        End If
        For i = 0 To m_intTableTotalRows - 1
            m_structLevelCompleteInfo = m_objListAllLevelsData(i)
            For jj = 0 To m_intNofInstalledStirFan - 1
                index = m_ListIntExistFanColumnsIdx(jj)
                ' Headers and alignment are set only on the first row of the first load, while
                ' cells are refilled on every call.
                If i = 0 And m_boolFirstLoad Then
                    dg_display.TheDataGrid.Columns(index).HeaderText = GetDeviceNumber(GetRelayLanguageString(CInt(m_listEnumExistStirFans(jj))))
                    dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
                End If
                ' Each call places a new image cell, chosen by the mode byte, in this fan's
                ' column.
                dg_display.TheDataGrid.Rows(i).Cells(index) = PutImages(CType(m_structLevelCompleteInfo, RecordData_Struct).FanModes(m_listIntExistStirFanIndexInLevelArray(jj)))
            Next
            For j = 0 To m_intNofInstalledVarFan - 1
                index = m_ListIntExistVarSpeedFanColumnsIdx(j)
                If i = 0 And m_boolFirstLoad Then
                    ' The enum value minus 9 plus 1 forms the label, so a value of 10 shows V2.
                    dg_display.TheDataGrid.Columns(index).HeaderText = "V" & CInt(m_listEnumExistVarSpeed(j) - 9 + 1).ToString
                    dg_display.ColumnFormat(index) = "{0:0}"
                    dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
                End If
                dg_display.TheDataGrid.Rows(i).Cells(index).Value = m_structLevelCompleteInfo.VariableStirFan(m_listIntExistVarFanIndexInLevelArray(j))
            Next
        Next
        m_boolRePaint = True
        ' Clearing the flag stops later calls from adding the fan columns a second time.
        m_boolFirstLoad = False
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim ii As Integer
        ' Only six labels exist, matching the six level rows. Errors while writing them are
        ' ignored.
        Dim levels_list As New List(Of String)(New String() {CStr(Language("PP_Level")), "-A-", "-B-", "-C-", "-D-", "-E-"})
        Try
            For ii = 0 To m_intTableTotalRows - 1
                dg_table.AddData(levels_list(ii), ii, 0)
            Next
        Catch ex As Exception

        End Try

    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 6
        m_intTableTotalColumns = 1
    End Sub
    Protected Function RelayExist(relay As UInt32) As Boolean
        ' FindItemInArray takes no search argument, so it reads the value placed in
        ' Utilities.SearchedValue just before the search.
        Utilities.SearchedValue = relay
        If Array.FindIndex(CType(_RelaysLayout, Object()), AddressOf Utilities.FindItemInArray) >= 0 Then
            Return True
        End If
        Return False
    End Function

    Protected Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As DalnoMex.datagridDisplay, NumberOfColumnToAdd As Integer)
        Try
            ' The loop is inclusive, so 5 stir fans and 2 variable fans (argument 6) add 7 columns
            ' named 4 to 10 with headers 0 to 6, and the total column count goes from 1 to 8.
            For Index = 0 To NumberOfColumnToAdd
                dg_display.TheDataGrid.Columns.Add(CStr(Index + 4), CStr(Index))
                m_intTableTotalColumns += 1
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
        End Try
    End Sub
    Protected Function GetDeviceNumber(DeviceName As String) As String
        ' Returns the text after the last space when it is numeric, so Stir Fan 12 gives 12. Any
        ' non-numeric result becomes an empty string.
        Dim LastSpace As Integer = DeviceName.LastIndexOf(" ")
        Dim DeviceNumber As String

        If LastSpace > -1 Then
            DeviceNumber = DeviceName.Substring(LastSpace + 1)
        Else
            ' Without a space, the last two characters are tried, then only the last one: Fan12
            ' gives 12, and FanA3 gives 3. This path needs a name of at least two characters.
            DeviceNumber = DeviceName.Substring(DeviceName.Length() - 2)
            If Not IsNumeric(DeviceNumber) Then
                DeviceNumber = DeviceName.Substring(DeviceName.Length() - 1)
            End If
        End If

        If Not IsNumeric(DeviceNumber) Then
            DeviceNumber = ""
        End If

        Return DeviceNumber
    End Function
    Protected Function PutImages(FanMode As Byte) As DataGridViewImageCell
        Dim imglst As New ImageList
        Dim cell As New DataGridViewImageCell()
        ' The mode byte is used directly as the image index.
        cell.Value = FanModeImages.Images(FanMode)
        Return cell
    End Function
End Class
''' <summary>
''' Adds nothing to HK_StirFanBase; it only calls the base constructor.
''' </summary>
Public Class StirFanBroiler
    Inherits HK_StirFanBase
    Public Sub New()
        MyBase.New()

    End Sub
End Class
''' <summary>
''' Adds nothing to HK_StirFanBase; it only calls the base constructor.
''' </summary>
Public Class StirFanLayers
    Inherits HK_StirFanBase
    Public Sub New()
        MyBase.New()

    End Sub

End Class
