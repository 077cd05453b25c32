' Decodes one block of program configuration from the raw buffer conv_buf into a
' cProgramConfigData object, then mirrors selected values into fields inherited from
' cPlatinumProTable. InitializeTable must run first: it builds the data object for the current
' MemoryVersion, picks the table version and command ID, and takes TableSize from that object.
' CopyData then picks one layout reader by MemoryVersion. Each reader walks conv_buf with a single
' offset cursor, so the order of its ElementConverterA calls is the byte layout. Most fields are
' always converted buffer-to-object; only eleven unit and ventilation fields follow the direction
' the caller passes.
Imports DalnoMex
Imports DalnoMex.Utilities

Imports SolnoLio

''' <summary>
''' The decoded state lives in m_objInstallationData. The inherited m_enum, m_bool, m_int and m_sng
''' fields are copied from it at the end of each reader, so they are only as current as the last
''' CopyData call.
''' </summary>
Public Class ProgramConfig
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Not set by the constructor and replaced by a new instance on every InitializeTable call.
    ''' ConfigData and every copy method therefore depend on InitializeTable having run at least
    ''' once.
    ''' </summary>
    Protected m_objInstallationData As cProgramConfigData
    ''' <summary>
    ''' Within this class only CopyDataTableVer9 writes this field, from FeedByQuantity. Under every
    ''' other layout it keeps whatever it held before, which is the Byte default of 0 if nothing
    ''' else has set it.
    ''' </summary>
    Protected m_enumFeedByQuantity As Byte

    ''' <summary>
    ''' Only the record size is fixed here. The data object, table version, command ID and TableSize
    ''' all wait for InitializeTable, because each of them depends on MemoryVersion.
    ''' </summary>
    Public Sub New()
        ' A fixed value of 1, independent of MemoryVersion. By contrast, TableSize is recomputed
        ' on every InitializeTable call from the data object.
        m_intRecordSize = 1
    End Sub
    ''' <summary>
    ''' Hands out the live object, not a snapshot, so values the copy methods decode later are
    ''' visible through a reference taken earlier. That holds only until the next InitializeTable
    ''' call, which swaps in a new object and leaves older references pointing at the discarded one.
    ''' </summary>
    Public ReadOnly Property ConfigData() As cProgramConfigData
        Get
            ' Returns Nothing if InitializeTable has not yet run, since the field is set nowhere
            ' else in this class.
            ConfigData = m_objInstallationData
        End Get
    End Property
    ''' <summary>
    ''' Steps run in a fixed order: base initialization, then a fresh data object built for
    ''' MemoryVersion, then the table version, the command ID and finally TableSize. TableSize must
    ''' come last because it is read from the object created a few lines earlier.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The object receives MemoryVersion so it can match that layout, and its DataSize becomes
        ' TableSize below. This line must stay ahead of that assignment or DataSize would be read
        ' from Nothing or from the previous object.
        m_objInstallationData = New cProgramConfigData(MemoryVersion)
        ' Cases are tested top to bottom, and Case Else takes every value no case names, including
        ' all values from 24 up. For example, MemoryVersion 8 matches Case 6, 8 and gives _6_OR_8,
        ' while 12 gives _11_To_14. From 15 up these bands match the ones CopyData uses to choose
        ' a reader; below 15 CopyData sends everything to CopyDataOld.
        Select Case MemoryVersion
            Case 1 To 4
                m_enumTableVersion = TableVersion._1_To_4

            Case 7
                m_enumTableVersion = TableVersion._7

            Case 6, 8
                m_enumTableVersion = TableVersion._6_OR_8

            ' Both 9 and 10 land here and share one enum member.
            Case 9 To 10
                m_enumTableVersion = TableVersion._67

            Case 11 To 14
                m_enumTableVersion = TableVersion._11_To_14

            Case 15 To 17
                m_enumTableVersion = TableVersion._15_To_17

            Case 18 To 19
                m_enumTableVersion = TableVersion._18_to_19
            Case 20 To 21
                m_enumTableVersion = TableVersion._20_to_21

            Case 22 To 23
                m_enumTableVersion = TableVersion._22_to_23
            Case Else
                m_enumTableVersion = TableVersion._24_and_up
        End Select
        ' The switch point is 17, which lies inside the 15 To 17 band. So MemoryVersion 15 and 16
        ' use &H90 while 17 uses &H10E, even though all three share one table version and one
        ' reader.
        If MemoryVersion >= 17 Then
            m_intTableCommandID = &H10E
        Else
            m_intTableCommandID = &H90
        End If
        ' The size comes from cProgramConfigData for this MemoryVersion, while the field order
        ' comes from the copy methods below. Nothing in this class checks that the two agree, so a
        ' change to one layout needs a matching change on the other side.
        TableSize = m_objInstallationData.DataSize

    End Sub

    ''' <summary>
    ''' Reader for MemoryVersion 1 to 14. One method covers many layouts by gating optional fields
    ''' on Table_Version and, for some, also on MemoryVersion above 10. Example: Table_Version 5
    ''' with MemoryVersion 9 reads CurvePoint and SpeedUnit but skips WodReduce, HeatMode, HeatCycle
    ''' and ExternalDevice, since each of those also needs MemoryVersion above 10.
    ''' </summary>
    Public Sub CopyDataOld(ByVal data_direction As DataDirection)

        ' Every ElementConverterA call below is handed this same variable, so call order is field
        ' order in conv_buf. Moving, adding or dropping a call shifts every field after it. The
        ' cursor starts at 1 in every copy method of this class.
        Dim lngOffset As Integer = 1

        ' Only the run from TemperatureUnit to EmptyHouseMode passes data_direction through. Every
        ' other field, here and in the other copy methods, is converted with CHAR_TO_OBJECT
        ' whatever the caller passes.
        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.Reminder, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' WodReduce sits between Reminder and LevelControl only when both conditions hold. With
        ' Table_Version 3 and MemoryVersion 12 it is absent, and LevelControl follows Reminder
        ' directly.
        If Table_Version >= 4 AndAlso MemoryVersion > 10 Then
            ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset)
        End If
        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ' Reminder and ThermostatTemperature appear only in CopyDataOld, CopyDataVer1,
        ' CopyDataVer2 and CopyDataVer4. The layouts from CopyDataNew on drop both, and every
        ' field after them moves up accordingly.
        ElementConverterA(conv_buf, m_objInstallationData.ThermostatTemperature, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ' These eleven contiguous fields are the only ones whose direction the caller controls.
        ' Their position relative to the CHAR_TO_OBJECT fields is the same in every layout in this
        ' class.
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ' The fields from FeedCycleInCycle through FeedByQuantity are present unconditionally in
        ' every layout. Apart from WodReduce above, the version gates in this method apply only to
        ' fields after this block.
        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' FirstTunnelLevel is decoded here but, in this reader, not mirrored into a base-class
        ' field. Mirroring it starts with CopyDataNew.
        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' The gates are thresholds, not exact matches. Table_Version 3 reads both CurvePoint and
        ' SpeedUnit, Table_Version 2 reads only CurvePoint, and Table_Version 1 reads neither.
        If Table_Version >= 2 Then
            ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)
        End If
        If Table_Version >= 3 Then
            ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)
        End If

        ' HeatMode and HeatCycle share WodReduce's two-part condition, so under a given
        ' Table_Version and MemoryVersion all three are either present or absent together.
        If Table_Version >= 4 AndAlso MemoryVersion > 10 Then
            ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
            ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        End If
        ' Needs Table_Version 5 or more as well as MemoryVersion above 10. ExternalDevice is read
        ' by no other copy method in this class.
        If Table_Version >= 5 AndAlso MemoryVersion > 10 Then
            ElementConverterA(conv_buf, m_objInstallationData.ExternalDevice, DataDirection.CHAR_TO_OBJECT, lngOffset)
        End If
        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        ' IIf compares only against YES_NO._NO, so any other value read from the buffer, expected
        ' or not, turns the flag on.
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        ' These assignments run even when the gates above skipped the source field. A skipped
        ' CurvePoint, SpeedUnit, HeatMode or HeatCycle is mirrored from whatever the data object
        ' held before this call.
        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        ' m_sngWodReduce is refreshed the same way whether or not WodReduce was read above.
        m_sngWodReduce = m_objInstallationData.WodReduce


    End Sub


    ''' <summary>
    ''' From 15 up, the bands match those in InitializeTable, so each reader meets a data object
    ''' built for the same band. Everything below 15 goes to CopyDataOld, which makes finer choices
    ''' from Table_Version. Example: MemoryVersion 19 goes to CopyDataTableVer6, and 30 falls to
    ''' Case Else and CopyDataTableVer9.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Select Case MemoryVersion
            Case 1 To 14
                CopyDataOld(data_direction)
            Case 15 To 17
                CopyDataNew(data_direction)
            Case 18 To 19
                CopyDataTableVer6(data_direction)
            Case 20 To 21
                CopyDataTableVer7(data_direction)
            Case 22 To 23
                CopyDataTableVer8(data_direction)
            Case Else
                CopyDataTableVer9(data_direction)
        End Select

    End Sub
    ''' <summary>
    ''' Ungated layout that ends at FeedByQuantity. Its 23 fields and their order match CopyDataOld
    ''' with Table_Version 1, where WodReduce, CurvePoint, SpeedUnit and the heat and
    ''' external-device fields are all absent.
    ''' </summary>
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ' Same cursor rule as in CopyDataOld: the buffer must carry exactly these fields in
        ' exactly this order, or every later field is read from the wrong position.
        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.Reminder, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ThermostatTemperature, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        ' This layout has a source only for the six base fields refreshed here.
        ' m_enumByWeightCurvePoint, the speed and heat fields and m_sngWodReduce keep whatever
        ' they held before.
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

    End Sub
    ''' <summary>
    ''' CopyDataVer1's layout with CurvePoint appended after FeedByQuantity. This matches
    ''' CopyDataOld with Table_Version 2: no SpeedUnit, WodReduce or heat fields.
    ''' </summary>
    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.Reminder, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ThermostatTemperature, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        ' Beyond the six fields CopyDataVer1 refreshes, only this one is added. It has a source in
        ' this layout because CurvePoint was read just before the Refresh UI block.
        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
    End Sub

    ''' <summary>
    ''' Matches CopyDataOld with Table_Version 4 and MemoryVersion above 10: WodReduce third, then
    ''' the CopyDataVer2 fields, then SpeedUnit, HeatMode and HeatCycle. ExternalDevice, which
    ''' CopyDataOld adds from Table_Version 5, is not part of this layout.
    ''' </summary>
    Public Sub CopyDataVer4(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.Reminder, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ' Read unconditionally here, unlike the gated read in CopyDataOld, so this layout always
        ' expects WodReduce between Reminder and LevelControl.
        ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ThermostatTemperature, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Set ahead of the Refresh UI block rather than inside it. The position makes no
        ' difference, since every assignment reads the already-filled data object and none depends
        ' on another.
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        m_sngWodReduce = m_objInstallationData.WodReduce

    End Sub
    ''' <summary>
    ''' Layout for MemoryVersion 15 to 17. Compared with CopyDataOld, it drops Reminder and
    ''' ThermostatTemperature, reads WodReduce unconditionally with initBirds right after it, and
    ''' has no ExternalDevice. It ends with SwitchChangeFlag and TempReminderFlag. No field is
    ''' gated, so each MemoryVersion in this band reads one exact sequence.
    ''' </summary>
    Public Sub CopyDataNew(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float --> short
        ElementConverterA(conv_buf, m_objInstallationData.initBirds, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float 

        ' With Reminder gone, LevelControl now follows initBirds directly. With
        ' ThermostatTemperature gone, TemperatureUnit follows LevelControl. Reusing the older
        ' order here would shift every field from this point on.
        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' FeedByQuantity keeps its place after FirstTunnelLevel in every layout, but this reader,
        ' like the older ones, does not mirror it into a base-class field.
        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' The heat fields are now always present, so the mirrored heat values below always come
        ' from this read rather than from earlier state.
        ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' These two flags close every layout from here through CopyDataTableVer9. Each later
        ' reader inserts its new fields just before SwitchChangeFlag, so the flags move further
        ' into the buffer with each one.
        ElementConverterA(conv_buf, m_objInstallationData.SwitchChangeFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.TempReminderFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        m_sngWodReduce = m_objInstallationData.WodReduce

        ' From this layout on, FirstTunnelLevel, initBirds and the two trailing flags are also
        ' mirrored. The older readers in this class never write these four base fields.
        m_intFirstTunnelLevel = m_objInstallationData.FirstTunnelLevel
        m_initBirds = m_objInstallationData.initBirds
        m_intSwitchChangeFlag = m_objInstallationData.SwitchChangeFlag
        m_intTempReminderFlag = m_objInstallationData.TempReminderFlag
    End Sub

    ''' <summary>
    ''' Layout for MemoryVersion 18 and 19: CopyDataNew's fields with FeedScaleFlag inserted between
    ''' HeatCycle and SwitchChangeFlag. This moves both trailing flags one field further into the
    ''' buffer.
    ''' </summary>
    Public Sub CopyDataTableVer6(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float --> short
        ElementConverterA(conv_buf, m_objInstallationData.initBirds, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float 

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedScaleFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SwitchChangeFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' TempReminderFlag stays the last field read, as in CopyDataNew.
        ElementConverterA(conv_buf, m_objInstallationData.TempReminderFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        ' FeedScaleFlag uses the same rule as FeedCycleInCycle: anything other than YES_NO._NO
        ' becomes True.
        m_boolIsFeedScale = IIf(m_objInstallationData.FeedScaleFlag = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        m_sngWodReduce = m_objInstallationData.WodReduce

        ' The four assignments from here down carry over unchanged from CopyDataNew, so base-class
        ' state for these fields behaves the same across MemoryVersion 15 to 19.
        m_intFirstTunnelLevel = m_objInstallationData.FirstTunnelLevel
        m_initBirds = m_objInstallationData.initBirds
        m_intSwitchChangeFlag = m_objInstallationData.SwitchChangeFlag
        m_intTempReminderFlag = m_objInstallationData.TempReminderFlag

    End Sub
    ''' <summary>
    ''' Layout for MemoryVersion 20 and 21: CopyDataTableVer6's fields plus FeedArea and then
    ''' EnableChill, placed after FeedScaleFlag and ahead of the two trailing flags.
    ''' </summary>
    Public Sub CopyDataTableVer7(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float --> short
        ElementConverterA(conv_buf, m_objInstallationData.initBirds, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float 

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedScaleFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' FeedArea and EnableChill keep this order in every later layout, so they must not be
        ' swapped here without doing the same in CopyDataTableVer8 and CopyDataTableVer9, whose
        ' positions follow from this sequence.
        ElementConverterA(conv_buf, m_objInstallationData.FeedArea, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.EnableChill, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SwitchChangeFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.TempReminderFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_boolIsFeedScale = IIf(m_objInstallationData.FeedScaleFlag = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        m_sngWodReduce = m_objInstallationData.WodReduce

        m_intFirstTunnelLevel = m_objInstallationData.FirstTunnelLevel
        m_initBirds = m_objInstallationData.initBirds
        m_intSwitchChangeFlag = m_objInstallationData.SwitchChangeFlag
        m_intTempReminderFlag = m_objInstallationData.TempReminderFlag
        ' Assigned directly rather than through IIf, so these fields take the converted value
        ' without the YES_NO._NO comparison used for FeedCycleInCycle and FeedScaleFlag.
        m_boolFeedArea = m_objInstallationData.FeedArea
        m_boolEnableChill = m_objInstallationData.EnableChill

    End Sub
    ''' <summary>
    ''' Layout for MemoryVersion 22 and 23: CopyDataTableVer7's fields plus AdvanceFeed after
    ''' EnableChill, again ahead of SwitchChangeFlag and TempReminderFlag.
    ''' </summary>
    Public Sub CopyDataTableVer8(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float --> short
        ElementConverterA(conv_buf, m_objInstallationData.initBirds, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float 

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ScaleMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelector, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedScaleFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedArea, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.EnableChill, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' AdvanceFeed is read only here and in CopyDataTableVer9, where it holds the same
        ' position.
        ElementConverterA(conv_buf, m_objInstallationData.AdvanceFeed, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SwitchChangeFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.TempReminderFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        m_enumScaleMode = m_objInstallationData.ScaleMode
        m_enumCurveSelector = m_objInstallationData.CurveSelector
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_boolIsFeedScale = IIf(m_objInstallationData.FeedScaleFlag = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        ' The mirroring below follows the CopyDataTableVer7 pattern, with AdvanceFeed added
        ' through m_boolAdvanecFeed.
        m_sngWodReduce = m_objInstallationData.WodReduce

        m_intFirstTunnelLevel = m_objInstallationData.FirstTunnelLevel
        m_initBirds = m_objInstallationData.initBirds
        m_intSwitchChangeFlag = m_objInstallationData.SwitchChangeFlag
        m_intTempReminderFlag = m_objInstallationData.TempReminderFlag
        m_boolFeedArea = m_objInstallationData.FeedArea
        m_boolAdvanecFeed = m_objInstallationData.AdvanceFeed

    End Sub
    ''' <summary>
    ''' Reader for MemoryVersion 24 and up and for any value CopyData assigns to no band. Its byte
    ''' layout is that of CopyDataTableVer8. The two positions that held ScaleMode and CurveSelector
    ''' are decoded into ScaleModeBro and CurveSelectorBre instead, so the same buffer positions
    ''' feed different properties.
    ''' </summary>
    Public Sub CopyDataTableVer9(ByVal data_direction As DataDirection)

        Dim lngOffset As Integer = 1

        ElementConverterA(conv_buf, m_objInstallationData.ZeroPressure, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WodReduce, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float --> short
        ElementConverterA(conv_buf, m_objInstallationData.initBirds, DataDirection.CHAR_TO_OBJECT, lngOffset) ' Float 

        ElementConverterA(conv_buf, m_objInstallationData.LevelControl, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TemperatureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.WeightUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.LengthUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CapacityUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.PressureUnit, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.VentMode, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.GrowingZone, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.MinimumVentilation, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.NaturalVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.TunnelVentilation, data_direction, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.EmptyHouseMode, data_direction, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedCycleInCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ' Occupies the same position as ScaleMode in every earlier layout, and the next line takes
        ' CurveSelector's position. The cursor, not the name, decides what is read, so swapping
        ' these two lines would swap their values.
        ElementConverterA(conv_buf, m_objInstallationData.ScaleModeBro, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.CurveSelectorBre, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.ZoneInletOpMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.ExtensionFirstCardNumber, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HistoryResolution, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FirstTunnelLevel, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedByQuantity, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.CurvePoint, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SpeedUnit, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.HeatMode, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ElementConverterA(conv_buf, m_objInstallationData.HeatCycle, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedScaleFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.FeedArea, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.EnableChill, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.AdvanceFeed, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ElementConverterA(conv_buf, m_objInstallationData.SwitchChangeFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)

        ' Still the last field, so this layout has the same total field count as
        ' CopyDataTableVer8.
        ElementConverterA(conv_buf, m_objInstallationData.TempReminderFlag, DataDirection.CHAR_TO_OBJECT, lngOffset)
        ' Refresh UI
        m_enumVentMode = m_objInstallationData.VentMode
        ' This refresh writes m_enumScaleModeBro and m_enumCurveSelectorBre, set further down, and
        ' never m_enumScaleMode or m_enumCurveSelector. Under this layout those two older fields
        ' keep whatever an earlier reader left in them.
        m_boolFeedCycleInCycle = IIf(m_objInstallationData.FeedCycleInCycle = YES_NO._NO, False, True)
        m_boolIsFeedScale = IIf(m_objInstallationData.FeedScaleFlag = YES_NO._NO, False, True)
        m_enumLevelControl = m_objInstallationData.LevelControl
        m_enumZoneInletOpMode = m_objInstallationData.ZoneInletOpMode

        m_enumByWeightCurvePoint = m_objInstallationData.CurvePoint
        m_enumWinSpeedUnit = m_objInstallationData.SpeedUnit
        m_enumHeatMode = m_objInstallationData.HeatMode
        m_enumHeatCycle = m_objInstallationData.HeatCycle

        ' WodReduce and initBirds keep the positions they have had since CopyDataNew, so these
        ' values come from the same buffer positions as in the three previous layouts.
        m_sngWodReduce = m_objInstallationData.WodReduce

        m_intFirstTunnelLevel = m_objInstallationData.FirstTunnelLevel
        m_initBirds = m_objInstallationData.initBirds
        m_intSwitchChangeFlag = m_objInstallationData.SwitchChangeFlag
        m_intTempReminderFlag = m_objInstallationData.TempReminderFlag
        m_boolFeedArea = m_objInstallationData.FeedArea
        m_boolAdvanecFeed = m_objInstallationData.AdvanceFeed

        ' These two values come from the positions read at the former ScaleMode and CurveSelector
        ' slots.
        m_enumCurveSelectorBre = m_objInstallationData.CurveSelectorBre
        m_enumScaleModeBro = m_objInstallationData.ScaleModeBro

        ' The only write to this class's own field. FeedByQuantity is read in every layout, but
        ' only this reader stores it here, narrowing it into the Byte field.
        m_enumFeedByQuantity = m_objInstallationData.FeedByQuantity
    End Sub

End Class
