' Holds one controller main-screen record in one of three layouts, chosen by the inherited
' Table_Version. Versions 3 and 4 keep their alarm object inside their structure, while version 5
' keeps it in the separate m_objNet_Alarm field. CopyData routes to the copier for the current
' version. That copier starts at position 1 of conv_buf, fills the alarm block with GetAlarmsPart
' and then passes each field through ElementConverter in a fixed order. The read-only properties
' pick the matching structure and turn raw values into display values: weights go through
' WeightToViewNoFormat and rounding, and on/off bytes become Language strings. The constructor
' prepares the version 3 and 4 structures, and InitializeTable must run before a version 5 copy so
' that its arrays exist and the record size is set.
Imports DalnoMex.Utilities

''' <summary>
''' Any Table_Version outside 3 to 5 copies nothing, while the getters fall back to empty strings,
''' zero, False or the version 5 data.
''' </summary>
Public Class MainScreen
    Inherits SolnoLio.cRSW2Table


    ''' <summary>
    ''' Layout for table version 3; its Net_Alarm object is created by the constructor through
    ''' Initialize.
    ''' </summary>
    Private main_screen As MainScreen_Struct
    ''' <summary>
    ''' Layout for version 4, which adds Flock and Growth_Day to the version 3 fields; its alarm
    ''' object is also created in the constructor.
    ''' </summary>
    Private main_screen_Ver4 As MainScreen_Ver_4_Struct
    ''' <summary>
    ''' Layout for version 5; it has no alarm member, so alarms for this version live in
    ''' m_objNet_Alarm, and its four arrays stay unallocated until InitializeTable calls Initialize.
    ''' </summary>
    Private main_screen_Ver5 As MainScreen_Ver_5_Struct
    ''' <summary>
    ''' Byte count of the alarm block, added to the structure size in InitializeTable because the
    ''' version 5 structure carries no alarm member of its own.
    ''' </summary>
    Const NET_ALARM_SIZE As Byte = 12
    ''' <summary>
    ''' Serves as the element count for all four version 5 arrays: Initialize gives each an upper
    ''' bound of Valve - 1, so 8 slots indexed 0 to 7, which matches the fixed 0 To 7 loops in
    ''' CopyDataVer5.
    ''' </summary>
    Const Valve As Byte = 8    'Added to Screen Ver 5 valve1(1-8) valve2(1-8)

    ''' <summary>
    ''' Filled by GetAlarmsPart in CopyDataVer5 and returned by Net_Alarm for version 5 and any
    ''' higher version.
    ''' </summary>
    Public m_objNet_Alarm As SolnoLio.cNetAlarm = New SolnoLio.cNetAlarm


    ''' <summary>
    ''' Holds whatever string a caller assigns through Time; nothing in this class parses or fills
    ''' it.
    ''' </summary>
    Private m_strControllerTime As String
  

    Structure MainScreen_Struct
        Public Net_Alarm As SolnoLio.cNetAlarm
        Public DailyFeed1 As Short
        Public DailyFeed2 As Short
        Public silo1_qty As Short
        Public silo2_qty As Short
        Public Mode As Byte
        Public Auger1 As Byte
        Public Auger2 As Byte
        Public Alarm As Byte
        Public Feed_By_Qty As Byte
        Public Feed_Cycle As Byte
        ''' <summary>
        ''' Creates the alarm instance that GetAlarmsPart fills in CopyDataVer3; it is called from
        ''' the constructor.
        ''' </summary>
        Public Sub Initialize()
            Net_Alarm = New SolnoLio.cNetAlarm
        End Sub
    End Structure

    Structure MainScreen_Ver_4_Struct
        Public Net_Alarm As SolnoLio.cNetAlarm
        Public Flock As Integer
        Public DailyFeed1 As Short
        Public DailyFeed2 As Short
        Public silo1_qty As Short
        Public silo2_qty As Short
        Public Growth_Day As Short
        Public Mode As Byte
        Public Auger1 As Byte
        Public Auger2 As Byte
        Public Alarm As Byte
        Public Feed_By_Qty As Byte
        Public Feed_Cycle As Byte
        ''' <summary>
        ''' Called from the constructor, like the version 3 Initialize, so CopyDataVer4 has an alarm
        ''' object to fill.
        ''' </summary>
        Public Sub Initialize()
            Net_Alarm = New SolnoLio.cNetAlarm
        End Sub
    End Structure


    Structure MainScreen_Ver_5_Struct
        Public TargetFeed1 As Single
        Public TargetFeed2 As Single
        Public Flock As Integer
        Public DailyFeed1 As Short
        Public DailyFeed2 As Short
        Public silo1_qty As Short
        Public silo2_qty As Short
        Public Growth_Day As Short
        Public Containers1() As Short
        Public Containers2() As Short
        Public Mode As Byte
        Public Auger1 As Byte
        Public Auger2 As Byte
        Public Feeder1 As Byte
        Public Feeder2 As Byte
        Public Valve1() As Byte
        Public Valve2() As Byte
        Public Light As Byte
        Public Alarm As Byte
        Public Feed_By_Qty As Byte
        Public Feed_Cycle As Byte
        Public SkipMode As Byte
        Public WeightUnit As Byte
        Public Dateas As Byte
        ''' <summary>
        ''' Allocates the four 8-element arrays that CopyDataVer5 indexes; without this call those
        ''' loops would index Nothing arrays.
        ''' </summary>
        Public Sub Initialize()
            ReDim Me.Valve1(Valve - 1)
            ReDim Me.Valve2(Valve - 1)
            ReDim Containers1(Valve - 1)
            ReDim Containers2(Valve - 1)
        End Sub
    End Structure


    ''' <summary>
    ''' Returns the current version's structure as Object, so late-bound access such as
    ''' obj.Net_Alarm works on any layout. A Structure returned this way is boxed as a copy, so
    ''' writes through it would not reach the field. Net_Alarm is a class reference, however, and
    ''' still points at the stored alarm object. Unknown versions get the version 5 structure.
    ''' </summary>
    Private ReadOnly Property obj As Object
        Get
            Select Case Table_Version
                Case 3
                    Return main_screen
                Case 4
                    Return main_screen_Ver4
                Case 5
                    Return main_screen_Ver5
                Case Else
                    Return main_screen_Ver5
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Only the version 3 and 4 layouts are prepared here; the version 5 arrays are allocated in
    ''' InitializeTable.
    ''' </summary>
    Public Sub New()
        main_screen.Initialize()
        main_screen_Ver4.Initialize()
        m_intTableCommandID = 44
    End Sub

    Public Property Time() As String
        Get
            Return m_strControllerTime
        End Get
        Set(value As String)
            m_strControllerTime = value
        End Set
    End Property

    Default ReadOnly Property DeviceValue(ByVal DeviceGroupName As String, Optional ByVal DeviceNumber As Int16 = 1) As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Version 3 reads through the late-bound obj and version 4 through its field; both return the
    ''' alarm object created in the constructor and filled by GetAlarmsPart.
    ''' </summary>
    Public ReadOnly Property Net_Alarm As SolnoLio.cNetAlarm
        Get
            Select Case Table_Version
                Case 3
                    Return obj.Net_Alarm
                Case 4
                    Return main_screen_Ver4.Net_Alarm
                Case 5
                    Return Me.m_objNet_Alarm
                Case Else
                    Return Me.m_objNet_Alarm
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Growth_Day is a Short converted implicitly to String, so a stored 35 becomes "35". Version 3
    ''' has no such field, and version 4 Poultry_with_scales controllers report an empty string.
    ''' </summary>
    Public ReadOnly Property Growth_Day As String
        Get
            Select Case Table_Version
                Case 3
                    Return ""
                Case 4
                    If m_enumRSW2Type = DalnoMex.RSW2_TYPES.Poultry_with_scales Then
                        Return ""
                    Else

                        Return main_screen_Ver4.Growth_Day
                    End If
                Case 5
                    Return main_screen_Ver5.Growth_Day
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The stored byte becomes Boolean by implicit conversion, so 0 gives False and any other value
    ''' gives True. Version 5 Model_RSW_Micro controllers always report False, whatever the byte
    ''' holds.
    ''' </summary>
    Public ReadOnly Property Feed_By_Qty As Boolean
        Get
            Select Case Table_Version
                Case 3
                    Return obj.Feed_By_Qty
                Case 4
                    Return main_screen_Ver4.Feed_By_Qty
                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return False
                        Case Else
                            Return main_screen_Ver5.Feed_By_Qty
                    End Select

                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Converts the raw silo quantity with WeightToViewNoFormat, rounds it to zero decimals, drops
    ''' any leftover fraction with Fix and narrows it to Short. CShort throws OverflowException if
    ''' the converted value falls outside -32768 to 32767.
    ''' </summary>
    Public ReadOnly Property Silo2 As Short
        Get
            Select Case Table_Version
                Case 3
                    Return CShort(Fix(RoundNumber(WeightToViewNoFormat(main_screen.silo2_qty), 0)))
                Case 4
                    Return CShort(Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver4.silo2_qty), 0)))
                Case 5
                    Return CShort(Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver5.silo2_qty), 0)))
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Same conversion chain as Silo2, including the OverflowException from CShort when the
    ''' converted weight does not fit in a Short.
    ''' </summary>
    Public ReadOnly Property Silo1 As Short
        Get
            Select Case Table_Version
                Case 3
                    Return CShort(Fix(RoundNumber(WeightToViewNoFormat(main_screen.silo1_qty), 0)))
                Case 4
                    Return CShort(Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver4.silo1_qty), 0)))
                Case 5
                    Return CShort(Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver5.silo1_qty), 0)))
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Uses the same conversion as the silo properties but returns a Single without the Short
    ''' narrowing, so large converted weights do not overflow here.
    ''' </summary>
    Public ReadOnly Property DailyFeed1 As Single
        Get

            Select Case Table_Version
                Case 3
                    Return Fix((RoundNumber(WeightToViewNoFormat(main_screen.DailyFeed1), 0)))
                Case 4
                    Return Fix((RoundNumber(WeightToViewNoFormat(main_screen_Ver4.DailyFeed1), 0)))
                Case 5
                    Return Fix((RoundNumber(WeightToViewNoFormat(main_screen_Ver5.DailyFeed1), 0)))
                Case Else
                    Return 0
            End Select

        End Get
    End Property
    ''' <summary>
    ''' Mirror of DailyFeed1 for the second feed line, with the same rounding and truncation.
    ''' </summary>
    Public ReadOnly Property DailyFeed2 As Single
        Get
            Select Case Table_Version
                Case 3
                    Return Fix((RoundNumber(WeightToViewNoFormat(main_screen.DailyFeed2), 0)))
                Case 4
                    Return Fix((RoundNumber(WeightToViewNoFormat(main_screen_Ver4.DailyFeed2), 0)))
                Case 5
                    Return Fix((RoundNumber(WeightToViewNoFormat(main_screen_Ver5.DailyFeed2), 0)))
                Case Else
                    Return 0
            End Select

        End Get

    End Property
    ''' <summary>
    ''' Builds a resource key by appending the byte to "RSW2_OFF_ON", so a value of 1 looks up
    ''' "RSW2_OFF_ON1", and returns the Language text for that key as a string.
    ''' </summary>
    Public ReadOnly Property Auger1() As String
        Get

            Select Case Table_Version
                Case 3
                    Return CStr(Language("RSW2_OFF_ON" & main_screen.Auger1))

                Case 4
                    Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver4.Auger1))
                Case 5
                    Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver5.Auger1))
                Case Else
                    Return CStr("")
            End Select

        End Get

    End Property

    ''' <summary>
    ''' Same key-building lookup as Auger1, applied to the Auger2 byte of the current layout.
    ''' </summary>
    Public ReadOnly Property Auger2() As String
        Get
            Select Case Table_Version
                Case 3
                    Return CStr(Language("RSW2_OFF_ON" & main_screen.Auger2))

                Case 4
                    Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver4.Auger2))
                Case 5
                    Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver5.Auger2))
                Case Else
                    Return CStr("")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Versions 3 and 4 have empty Case branches that fall through to the final Return of an empty
    ''' string. Only version 5 Model_RSW_Micro controllers get the translated on/off text.
    ''' </summary>
    Public ReadOnly Property Feeder1() As String
        Get
            Select Case Table_Version
                Case 3

                Case 4

                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver5.Feeder1))
                        Case Else
                            Return CStr("")
                    End Select
                Case Else
                    Return CStr("")
            End Select
            Return CStr("")
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as Feeder1, for the second feeder byte.
    ''' </summary>
    Public ReadOnly Property Feeder2() As String
        Get
            Select Case Table_Version
                Case 3

                Case 4

                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver5.Feeder2))
                        Case Else
                            Return CStr("")
                    End Select
                Case Else
                    Return CStr("")
            End Select
            Return CStr("")
        End Get
    End Property

    ''' <summary>
    ''' A value is reported only for version 5 Model_RSW_Micro controllers, using the same weight
    ''' conversion as the feed values. Every other case returns 0, with versions 3 and 4 reaching it
    ''' through the trailing Return.
    ''' </summary>
    Public ReadOnly Property TargetFeed1 As Single
        Get
            Select Case Table_Version
                Case 3


                Case 4


                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver5.TargetFeed1), 0))
                        Case Else
                            Return 0
                    End Select

                Case Else
                    Return 0
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Second-line counterpart of TargetFeed1, with the same Micro-only rule.
    ''' </summary>
    Public ReadOnly Property TargetFeed2 As Single
        Get
            Select Case Table_Version
                Case 3


                Case 4


                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver5.TargetFeed2), 0))
                        Case Else
                            Return 0
                    End Select

                Case Else
                    Return 0
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Reads the same DailyFeed1 field as the DailyFeed1 property, but yields a value only for
    ''' version 5 Model_RSW_Micro controllers and returns 0 otherwise.
    ''' </summary>
    Public ReadOnly Property FeedSupply1 As Single
        Get
            Select Case Table_Version
                Case 3


                Case 4


                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver5.DailyFeed1), 0))
                        Case Else
                            Return 0
                    End Select

                Case Else
                    Return 0
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Micro-only view of DailyFeed2, built the same way as FeedSupply1.
    ''' </summary>
    Public ReadOnly Property FeedSupply2 As Single
        Get
            Select Case Table_Version
                Case 3


                Case 4


                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return Fix(RoundNumber(WeightToViewNoFormat(main_screen_Ver5.DailyFeed2), 0))
                        Case Else
                            Return 0
                    End Select

                Case Else
                    Return 0
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Same Micro-only on/off lookup as Feeder1, built from the Light byte; every other case
    ''' returns an empty string.
    ''' </summary>
    Public ReadOnly Property Light() As String
        Get
            Select Case Table_Version
                Case 3

                Case 4

                Case 5
                    Select Case m_enumRSW2Type
                        Case DalnoMex.RSW2_TYPES.Model_RSW_Micro
                            Return CStr(Language("RSW2_OFF_ON" & main_screen_Ver5.Light))
                        Case Else
                            Return CStr("")
                    End Select
                Case Else
                    Return CStr("")
            End Select
            Return CStr("")
        End Get
    End Property

    ''' <summary>
    ''' The base class initializes first. Then, for version 5 and above, the arrays are allocated
    ''' and the record size becomes the structure size plus the alarm block. For versions below 5,
    ''' the record and table sizes keep whatever the base call left.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Table_Version < 5 Then

        Else
            main_screen_Ver5.Initialize()
            ' The alarm block is counted separately because GetAlarmsPart fills m_objNet_Alarm,
            ' which lies outside main_screen_Ver5.
            m_intRecordSize = sizeof(main_screen_Ver5) + NET_ALARM_SIZE
            TableSize = m_intRecordSize

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on Table_Version; any other version performs no copy, although InitializeTable
    ''' still sizes versions above 5 like version 5.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 3 Then
            CopyDataVer3(data_direction)
        ElseIf Table_Version = 4 Then
            CopyDataVer4(data_direction)
        ElseIf Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If

    End Sub


    ''' <summary>
    ''' Walks the version 3 layout: the alarm block first, then the four feed and silo Shorts, then
    ''' six Bytes. Each call receives the same stream_pointer, starting at 1, so this call order is
    ''' the wire order and must match the controller's record.
    ''' </summary>
    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim stream_pointer As Integer = 1
        GetAlarmsPart(stream_pointer, main_screen.Net_Alarm)
        ElementConverter(conv_buf, main_screen.DailyFeed1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.DailyFeed2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.silo1_qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.silo2_qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Mode, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Auger1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Auger2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Alarm, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Feed_By_Qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Feed_Cycle, data_direction, stream_pointer, IsBigEndian)
        ' Comparing the Byte with False converts False to 0, so any nonzero Feed_Cycle, for
        ' example 2, sets the inherited m_boolRSW2Feed_Cycle to True.
        m_boolRSW2Feed_Cycle = main_screen.Feed_Cycle <> False
    End Sub

    ''' <summary>
    ''' Version 4 order: the alarm block, the Flock Integer, the four feed and silo Shorts,
    ''' Growth_Day, then six Bytes. Flock and Growth_Day sit at those positions in the stream, not
    ''' at the end.
    ''' </summary>
    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        Dim stream_pointer As Integer = 1
        GetAlarmsPart(stream_pointer, main_screen_Ver4.Net_Alarm)
        ElementConverter(conv_buf, main_screen_Ver4.Flock, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.DailyFeed1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.DailyFeed2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.silo1_qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.silo2_qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Growth_Day, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Mode, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Auger1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Auger2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Alarm, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Feed_By_Qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver4.Feed_Cycle, data_direction, stream_pointer, IsBigEndian)
        ' Same nonzero-to-True rule as version 3, applied to the version 4 byte.
        m_boolRSW2Feed_Cycle = main_screen_Ver4.Feed_Cycle <> False
    End Sub

    ''' <summary>
    ''' Version 5 order: alarms into m_objNet_Alarm, two Singles, Flock, five Shorts, eight
    ''' Containers1 then eight Containers2 Shorts, five Bytes, eight Valve1 then eight Valve2 Bytes,
    ''' and seven trailing Bytes. The loops index arrays that Initialize allocates in
    ''' InitializeTable, so that call must come first.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Byte
        Dim stream_pointer As Integer = 1
        GetAlarmsPart(stream_pointer, m_objNet_Alarm)
        ElementConverter(conv_buf, main_screen_Ver5.TargetFeed1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.TargetFeed2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Flock, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.DailyFeed1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.DailyFeed2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.silo1_qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.silo2_qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Growth_Day, data_direction, stream_pointer, IsBigEndian)
        ' Containers1(), Containers2()
        For i = 0 To 7
            ' The loop bound 7 must stay equal to Valve - 1 as used in Initialize, or the loop and
            ' the array size will disagree.
            ElementConverter(conv_buf, main_screen_Ver5.Containers1(i), data_direction, stream_pointer, IsBigEndian)
        Next
        For i = 0 To 7
            ElementConverter(conv_buf, main_screen_Ver5.Containers2(i), data_direction, stream_pointer, IsBigEndian)
        Next
        ElementConverter(conv_buf, main_screen_Ver5.Mode, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Auger1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Auger2, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Feeder1, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Feeder2, data_direction, stream_pointer, IsBigEndian)
        For i = 0 To 7
            ' The valve bytes follow the feeder bytes: first all eight Valve1 entries, then all
            ' eight Valve2 entries.
            ElementConverter(conv_buf, main_screen_Ver5.Valve1(i), data_direction, stream_pointer, IsBigEndian)
        Next
        For i = 0 To 7
            ElementConverter(conv_buf, main_screen_Ver5.Valve2(i), data_direction, stream_pointer, IsBigEndian)
        Next
        ElementConverter(conv_buf, main_screen_Ver5.Light, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Alarm, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Feed_By_Qty, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Feed_Cycle, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.SkipMode, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.WeightUnit, data_direction, stream_pointer, IsBigEndian)
        ElementConverter(conv_buf, main_screen_Ver5.Dateas, data_direction, stream_pointer, IsBigEndian)
        ' Sets the shared feed-cycle flag from the version 5 byte, with any nonzero value meaning
        ' True.
        m_boolRSW2Feed_Cycle = main_screen_Ver5.Feed_Cycle <> False
    End Sub


End Class
