' Describes the feed-days light table and, through a subclass that only changes the command ID,
' the no-feed-days one. After the base setup, InitializeTable registers the light and dimmer
' groups and sizes each of the 50 records from the connected device count. It then picks the
' caption by command ID and builds the column templates.
Imports DalnoMex

Public Class LightForFeedDaysVer24
    Inherits WaterFeedLightBaseClassVer24
    Private m_listIntIntensity As List(Of Byte)
    Private m_IntDimmerValue As Byte
    Private m_intTotalDimmers As Short
    Private m_intTotalLight As Short

    ''' <summary>
    ''' The light of feed days; LightForNoFeedDaysVer24 sets its own command after this.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = CommandIDRelatedToTables.LightFeedDays
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The light and light dimmer groups, whose connected outputs the record holds (dimmers of
        ' the converter cards join the analog outputs' in CreateColumnsTemplates).
        m_listStrTableDevicesGroup.AddRange({"Light", "LightDimmer"})
        ' The four lists run in parallel: index 0 describes the light group and index 1 the dimmer
        ' group, so each list must get its entries in the same order.
        m_listenumTableDevicesGroup.AddRange({COLUMN_TYPE.LIGHT, COLUMN_TYPE.LIGHT_DIMMER})
        m_listenumTableGroupsTypeOfIO.AddRange({TypeOfIO.DOutType, TypeOfIO.DOutType})
        m_listenumTableGroupsCardsKind.AddRange({CARD_KIND.ALL, CARD_KIND.ANALOG_OUT_CARD})


        m_intTotalDimmers = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("LightDimmer", TypeOfIO.DOutType)
        m_intTotalLight = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Light", TypeOfIO.DOutType)

        ' A record holds one info/value pair per connected light or dimmer, then day, start and
        ' end time; e.g. 3 lights and 2 dimmers give five pairs per record.
        m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * (m_intTotalDimmers + m_intTotalLight)
        m_intRecordSize += Utilities.SizeOf(m_structDeviceData.Day) + Utilities.SizeOf(m_structDeviceData.StartTime) + Utilities.SizeOf(m_structDeviceData.EndTime)
        m_intTotalTableDataSize = 50 * m_intRecordSize

        m_intTotalConectedDevices = m_intTotalDimmers + m_intTotalLight

        ' The subclass constructor runs after this class's, so its ID is tested here; a feed-days
        ' caption is set only while m_boolFeedCycleInCycle is true.
        If m_intTableCommandID = CommandIDRelatedToTables.LightNoFeedDays Then
            m_strTableCaption = CStr(Language("PP_Light_NoFeedDays"))
        ElseIf m_intTableCommandID = CommandIDRelatedToTables.LightFeedDays Then
            If (m_boolFeedCycleInCycle = True) Then
                m_strTableCaption = CStr(Language("PP_Light_FeedDays"))
            End If
        End If

        m_intTableTotalRows = 50

        CreateColumnsTemplates()
    End Sub


End Class

Public Class LightForNoFeedDaysVer24
    Inherits LightForFeedDaysVer24
    Public Sub New()
        m_intTableCommandID = CommandIDRelatedToTables.LightNoFeedDays

    End Sub

End Class
