' Decodes the relay test table of a controller into a sorted list of relay records, keyed by relay
' number, and holds a second table class for alarm tests. InitializeTable sizes one record from
' the memory version and multiplies it by the configured relay count. CopyData then walks the
' conversion buffer once per relay, choosing a layout by table version. Each decoded record gets a
' display name and a relay number, and SetSwitchState rewrites its auto/manual state before it is
' stored, using a converter picked by the relay's card type.
Imports DalnoMex

Public Class RelaysTest
    Inherits PlatinumPro.cPlatinumProTable
    ''' <summary>
    ''' The values of this enum are used as indexes into m_listRelaySwitchStateConvertor, so Regular
    ''' (0) and Emergency (1) must match the order in which the constructor adds the converters.
    ''' </summary>
    Private Enum RelaySwitchStateConvertorMethods
        Regular
        Emergency
    End Enum
    ''' <summary>
    ''' Rebuilt from scratch on every CopyData call; a relay number that repeats within one pass
    ''' makes SortedList.Add throw.
    ''' </summary>
    Private m_listStructRelaysAttributes As New SortedList(Of Short, RelaysTestData)()

    ''' <summary>
    ''' Scratch record shared by the decode loop and SetSwitchState, which reads and rewrites it
    ''' before it is copied into the list.
    ''' </summary>
    Dim m_structRelayAttribute As RelaysTestData
    Private m_listRelaySwitchStateConvertor As New List(Of Object)()

    Private m_enumConverterMethod As RelaySwitchStateConvertorMethods = RelaySwitchStateConvertorMethods.Regular
    ''' <summary>
    ''' Only a target for the relay-number field in the newer layout; its size is added to the
    ''' record size from memory version 15 on, and the value read is not used to key the list.
    ''' </summary>
    Private RelayNumber As Integer

    ''' <summary>
    ''' Sets the table command ID and turns off table refresh when running on one particular machine
    ''' name.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 72
        If My.Computer.Name = "DEV-WS.example" Then
            m_boolRefreshTable = False
        End If
        ' Add order fixes the converter index: Regular first, Emergency second.
        m_listRelaySwitchStateConvertor.Add(Utilities.RelaySwitchStateConvertor)
        m_listRelaySwitchStateConvertor.Add(Utilities.RelaySwitchStateEmergencyConvertor)

    End Sub

    ''' <summary>
    ''' Returns Nothing rather than an empty list when no relays were decoded, so callers must test
    ''' for Nothing.
    ''' </summary>
    Public ReadOnly Property RelaysData() As SortedList(Of Short, RelaysTestData)
        Get
            Dim relaysData_ As SortedList(Of Short, RelaysTestData) = Nothing

            If m_listStructRelaysAttributes.Count > 0 Then
                relaysData_ = m_listStructRelaysAttributes
            End If

            Return relaysData_
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' From memory version 15 on, each record carries an extra relay-number field after the
        ' controller data, so it counts toward the record size.
        If m_intMemoryVersion >= 15 Then
            m_intRecordSize = Utilities.sizeof(m_structRelayAttribute.ControllerData) + Utilities.sizeof(RelayNumber)
        Else
            m_intRecordSize = Utilities.sizeof(m_structRelayAttribute.ControllerData)
        End If
        ' For example, with 8 configured relays the table spans 8 records of m_intRecordSize
        ' bytes.
        m_intTotalTableDataSize = m_intRecordSize * m_objConfigurator.TotalRelays
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        ' Version 1 uses the layout without the relay-number field; any other version uses the
        ' layout that has it.
        Select Case Table_Version
            Case 1
                CopyData1(data_direction)
            Case Else
                CopyData2(data_direction)
        End Select
    End Sub

    Private Sub CopyData1(ByVal data_direction As DataDirection)
        Dim curr_element As Integer
        ' Conversion starts at offset 1 of conv_buf, and the order of the converter calls below
        ' must follow the field order of one record.
        Dim start_byte As Integer = 1
        ' Declared outside the loop so an entry with no device continues the count from the
        ' previous record.
        Dim relayNumber_ As Short = 0
        Dim isRelayDevice_ As Boolean

        m_listStructRelaysAttributes.Clear()
        Try
            'for IO_STATUS_AND_SWITCH command
            For curr_element = 0 To m_objConfigurator.TotalRelays - 1
                ' Clears the fields left over from the previous relay, such as DeviceName, before
                ' this record is filled.
                m_structRelayAttribute = Nothing
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.DeviceID, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.CurrentValue, data_direction, start_byte)
                ' Keeps two decimals, so a read of 12.3456 is stored as 12.35.
                m_structRelayAttribute.ControllerData.CurrentValue = Math.Round(m_structRelayAttribute.ControllerData.CurrentValue, 2)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.CurrentMinValue, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.CurrentMaxValue, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.OnOffState, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.SwitchAutoManualState, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.IsNC, data_direction, start_byte)
                ' An entry counts as a device only when its ID is neither the manager's none value
                ' nor zero.
                isRelayDevice_ = ((m_structRelayAttribute.ControllerData.DeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID) And m_structRelayAttribute.ControllerData.DeviceID <> 0)
                If isRelayDevice_ Then
                    relayNumber_ = m_objDevicesGroupsManager.DeviceNumber(m_structRelayAttribute.ControllerData.DeviceID)
                    m_structRelayAttribute.DeviceName = m_objDevicesGroupsManager.GroupNameForDisplay(m_structRelayAttribute.ControllerData.DeviceID) & " " & relayNumber_.ToString
                    ' The number shown in the name is the device number, but the record is keyed
                    ' by the relay position of the device.
                    relayNumber_ = m_objDevicesGroupsManager.RelayNumberByDeviceID(m_structRelayAttribute.ControllerData.DeviceID) 'Relay number by device position
                Else
                    ' For example, if the previous device was at relay 3, an empty slot here
                    ' becomes relay 4.
                    relayNumber_ += 1
                End If
                m_structRelayAttribute.RelayNumber = relayNumber_

                Call SetSwitchState()
                m_listStructRelaysAttributes.Add(m_structRelayAttribute.RelayNumber, m_structRelayAttribute)
            Next curr_element
        Catch ex As Exception

            Utilities.WriteErrorToFile("RelaysTest", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
            ' Any failure is written to the error file with the controller and command IDs and is
            ' then passed up to the caller.
            Throw ex
        End Try
    End Sub

    Private Sub CopyData2(ByVal data_direction As DataDirection)
        Dim curr_element As Integer
        Dim start_byte As Integer = 1


        m_listStructRelaysAttributes.Clear()
        Try
            Dim relayNumber_ As Short
            Dim isRelayDevice_ As Boolean

            For curr_element = 0 To m_objConfigurator.TotalRelays - 1
                m_structRelayAttribute = Nothing
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.DeviceID, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.CurrentValue, data_direction, start_byte)
                m_structRelayAttribute.ControllerData.CurrentValue = Math.Round(m_structRelayAttribute.ControllerData.CurrentValue, 2)
                ' Read into a shared field only to keep the buffer position in step; the key below
                ' comes from the loop index.
                Utilities.ElementConverterA(conv_buf, RelayNumber, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.CurrentMinValue, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.CurrentMaxValue, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.OnOffState, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.SwitchAutoManualState, data_direction, start_byte)
                Utilities.ElementConverterA(conv_buf, m_structRelayAttribute.ControllerData.IsNC, data_direction, start_byte)
                isRelayDevice_ = ((m_structRelayAttribute.ControllerData.DeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID) And m_structRelayAttribute.ControllerData.DeviceID <> 0)
                If isRelayDevice_ Then
                    relayNumber_ = m_objDevicesGroupsManager.DeviceNumber(m_structRelayAttribute.ControllerData.DeviceID)
                    m_structRelayAttribute.DeviceName = m_objDevicesGroupsManager.GroupNameForDisplay(m_structRelayAttribute.ControllerData.DeviceID) & " " & relayNumber_.ToString
                End If
                ' Relays are numbered by position in this layout: element 0 becomes relay 1, so
                ' keys cannot repeat.
                m_structRelayAttribute.RelayNumber = CType(curr_element + 1, Short)

                Call SetSwitchState()
                m_listStructRelaysAttributes.Add(m_structRelayAttribute.RelayNumber, m_structRelayAttribute)

            Next curr_element
        Catch ex As Exception
            Utilities.WriteErrorToFile("RelaysTest", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
            Throw ex
        End Try
    End Sub

    Private Function GetMultiLanguageString(ByVal RequestedStringKey As String, ByVal relay As UInt32) As String
        If RequestedStringKey = "" Then
            Return GetRelayLanguageString(relay)
        End If
        Return Language(RequestedStringKey)

    End Function


    Private Function OddRelay() As Boolean

        If m_structRelayAttribute.RelayNumber Mod 5 = 1 Or m_structRelayAttribute.RelayNumber Mod 5 = 3 Then
            Return True
        End If

        Return False
    End Function

    Private Function EvenRelay() As Boolean

        If m_structRelayAttribute.RelayNumber Mod 5 = 2 Or m_structRelayAttribute.RelayNumber Mod 5 = 4 Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Must run after RelayNumber, SwitchAutoManualState and OnOffState are set, because the card
    ''' type lookup and the conversion both read them.
    ''' </summary>
    Private Sub SetSwitchState()
        Dim cardType_ As RelayCardType = m_objConfigurator.RelayCardTypebyRelayNumber(m_structRelayAttribute.RelayNumber)

        Dim textStr = "Relay Number: " & m_structRelayAttribute.RelayNumber & "  Card Type: " & cardType_.ToString & " - > " &
         "State Before Convert: " & m_structRelayAttribute.ControllerData.SwitchAutoManualState.ToString

        ' Reset on every call so a relay on a regular card never reuses the emergency converter
        ' chosen for an earlier relay.
        m_enumConverterMethod = RelaySwitchStateConvertorMethods.Regular
        If cardType_ = RelayCardType.Emergency Then
            m_enumConverterMethod = RelaySwitchStateConvertorMethods.Emergency
        End If

        ' Late-bound call of the chosen converter, which takes the raw auto/manual state and the
        ' on/off state and returns the converted state.
        m_structRelayAttribute.ControllerData.SwitchAutoManualState = m_listRelaySwitchStateConvertor(m_enumConverterMethod)(m_structRelayAttribute.ControllerData.SwitchAutoManualState, m_structRelayAttribute.ControllerData.OnOffState)

        textStr &= "  State After Convert: " & m_structRelayAttribute.ControllerData.SwitchAutoManualState.ToString
        ' The before and after states go to the debug output only.
        Debug.WriteLine(textStr)
    End Sub


End Class

Public Class AlarmTest
    Inherits PlatinumPro.cPlatinumProTable

    Public Sub New()
        ' Sets the table command ID and hides the column header for this table.
        m_intTableCommandID = 122
        _ShowColumnsHeader = False

    End Sub

End Class
