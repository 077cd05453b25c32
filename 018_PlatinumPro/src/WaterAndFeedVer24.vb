Imports DalnoMex
Partial Public Class WaterAndFeedVer24
    Inherits WaterFeedLightBaseClassVer24

    ' FeedByWeight:
    ' DataStructure fixed v18

    ' FeedByQuantity:
    'Silo and feed plus water
    'the data is constructed from feed devicesnumbers =1.........up to 8 and feed=1 up to 8 and water 
    'each device is signed with its number (hopper :<= 8) same number is in table
    'target

    Private m_listIntFeedTarget As List(Of Single)
    Private m_IntFeedTarget As Single
    Private m_intTotalSilo As Int16
    Private m_intTotalAuger As Int16
    Private m_intTotalFeeder As Int16
    Private m_intTotalWater As Int16

    ''' <summary>
    ''' The water and feed table, 208 (the base class's other water and feed table beside 216).
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 208
    End Sub

    ''' <summary>
    ''' Builds the layout: counts the devices, sizes one buffer record from that count, inserts the
    ''' extra columns into the group lists, then builds the column templates from those lists.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        'Calls the Common Base Objects Initialize
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'Specific Initialization Done in this class:
        ' The water and feed groups, whose connected outputs the record holds.
        m_listStrTableDevicesGroup.AddRange({"Water", "Feed"})
        m_listenumTableDevicesGroup.AddRange({COLUMN_TYPE.WATER, COLUMN_TYPE.FEED})
        m_listenumTableGroupsTypeOfIO.AddRange({TypeOfIO.Output, TypeOfIO.Output})
        m_listenumTableGroupsCardsKind.AddRange({CARD_KIND.ALL, CARD_KIND.ALL})
        'Total connected Water
        m_intTotalWater = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Water", TypeOfIO.Output)
        ' Water and feed counts are connected outputs in both layouts. Only the third group (silo
        ' or auger) depends on FeedByQuantity.
        m_intTotalFeeder = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Feed", TypeOfIO.Output)

        'Get the data structure, record size and total table size
        If m_objProgramSetup.FeedByQuantity <> 0 Then
            ' Silos are counted with MaxDevicesInGroup on inputs, not with the connected count, so
            ' every silo position gets a slot in the record.
            m_intTotalSilo = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.Input)
            ' Each device adds one DeviceInfo/Value pair to a record. For example, 2 water + 3
            ' feed + 4 silos gives 9 pairs.
            m_intTotalConectedDevices = CShort(m_intTotalSilo + m_intTotalWater + m_intTotalFeeder)
            'Record Size
            m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * m_intTotalConectedDevices

        Else
            'Silo By weight + water+feed
            'Total connected auger
            'If version >=18 and platinum type 5 with no platinum card
            'Check also the panel flag for support_feed_scale

            If m_intMemoryVersion >= 18 Then
                ' On these four controller types, augers are counted only when FeedScaleFlag is
                ' off. Otherwise m_intTotalAuger keeps its previous value, which is 0 on the first
                ' call. The Select at the column insert below must follow the same rule.
                Select Case m_enumPlatinumType
                    Case ControllerType.PlatinumIndvDecisionDig, ControllerType.PlatinumIndvDecisionDig100, ControllerType.PlatinumIndvDecision8P, ControllerType.PlatinumIndvDecision16P
                        If Not m_objProgramSetup.FeedScaleFlag Then
                            m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.Output)
                        End If
                    Case Else
                        m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.Output)
                End Select
            Else
                m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.Output)
            End If


            m_intTotalConectedDevices = CShort(m_intTotalAuger + m_intTotalWater + m_intTotalFeeder)

            'Record Size
            m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * m_intTotalConectedDevices
        End If

        ' Day, start time and end time are added once per record, not once per device.
        m_intRecordSize += Utilities.sizeof(m_structDeviceData.Day) + Utilities.sizeof(m_structDeviceData.StartTime) + Utilities.sizeof(m_structDeviceData.EndTime)
        ' The table buffer holds TABLE_TOTAL_ROWS records of equal size.
        m_intTotalTableDataSize = m_intRecordSize * CInt(TABLE_TOTAL_ROWS)

        'Load Days Time Columns
        If m_objProgramSetup.FeedByQuantity <> 0 Then
            'Day Time Columns: Insert After the Feed Device ToTime --> After Silo
            m_intEndTimeColumn = 2
            ' The four group lists are parallel and are read by the same index, so every insert
            ' goes to the same position in each.
            m_listStrTableDevicesGroup.Insert(m_intEndTimeColumn, "TO_TIME")
            m_listenumTableDevicesGroup.Insert(m_intEndTimeColumn, COLUMN_TYPE.TO_TIME)
            m_listenumTableGroupsTypeOfIO.Insert(m_intEndTimeColumn, TypeOfIO.None)
            m_listenumTableGroupsCardsKind.Insert(m_intEndTimeColumn, CARD_KIND.ABS_NO_CARD)
            ' Silo columns follow the Feed column. If "Feed" is absent, IndexOf returns -1 and the
            ' silos go to position 0.
            m_intIndex = CShort(m_listStrTableDevicesGroup.IndexOf("Feed") + 1)
            For i As Integer = 1 To m_intTotalSilo
                m_listStrTableDevicesGroup.Insert(m_intIndex, "Silo")
                m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.SILO)
                m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Input)
                m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.ABS_SILO_CARD)
            Next
        Else

            'Find the Auger position and add auger info
            m_intIndex = CShort(m_listStrTableDevicesGroup.IndexOf("Feed") + 1)
            'If version >=18 and platinum type 5 with no platinum card
            'Check also the panel flag for support_feed_scale

            If m_intMemoryVersion >= 18 Then
                ' Must match the auger counting rule above. Otherwise the column list and the
                ' record size disagree.
                Select Case m_enumPlatinumType
                    Case ControllerType.PlatinumIndvDecisionDig, ControllerType.PlatinumIndvDecisionDig100, ControllerType.PlatinumIndvDecision8P, ControllerType.PlatinumIndvDecision16P
                        If Not m_objProgramSetup.FeedScaleFlag Then
                            m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")
                            m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
                            m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Output)
                            m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.ABS_FEED_CARD)
                        End If
                    Case Else
                        m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")
                        m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
                        m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Output)
                        m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.ABS_FEED_CARD)

                End Select
            Else
                m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")
                m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
                m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Output)
                m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.ABS_FEED_CARD)

            End If

        End If

        'Total rows
        m_intTableTotalRows = TABLE_TOTAL_ROWS

        'Initialize Data Array
        m_listRowsData.Clear()

        'Create all template columns that are lead to the feedtime column
        CreateColumnsTemplates()



    End Sub
End Class
