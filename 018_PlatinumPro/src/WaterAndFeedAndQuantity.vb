' Holds a 50-row water and feed schedule table and converts it to and from conv_buf. The program's
' FeedByQuantity setting decides between two layouts. In quantity mode the table gains a TO_TIME
' column and a per-silo feed target column. Otherwise it gains an auger column. InitializeTable
' must run first, because it inserts the extra column into four parallel column lists, sizes the
' records and builds the templates. CopyDataForReceive and CopyDataForTransmit then walk the
' buffer with the shared m_intIndex cursor. In both methods the silo targets come before the fixed
' fields of each record.
Imports DalnoMex

Public Class WaterAndFeed
    Inherits WaterFeedLightBaseClass
#Region "Structure"
    ''' <summary>
    ''' Fixed fields of one record, in buffer order, following the silo targets. EndTime is used
    ''' only in quantity mode and AugerDeviceInfo only in the other mode, but both always have space
    ''' in the record.
    ''' </summary>
    Structure structWaterFeedAugerSiloTable
        Dim Day As INT16
        Dim StartTime As Int16
        Dim EndTime As Int16
        Dim WaterDeviceInfo As Int16
        Dim FeedDeviceInfo As Int16
        Dim AugerDeviceInfo As Int16
    End Structure

#End Region
#Region "Declaration"
    Dim m_listIntFeedTarget As List(Of Single)
    Dim m_structWaterFeed As structWaterFeedAugerSiloTable
    Dim m_IntFeedTarget As Single
    ''' <summary>
    ''' Number of Single feed targets per record, taken from the largest Silo output group.
    ''' </summary>
    Dim m_intTotalSilo As Int16
#End Region

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTotalSilo = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.Output)

        ' Len of a Single is 4. For example, if sizeof reports 12 for the six Int16 fields and
        ' there are 3 silos, a record is 24 bytes and the table is 1200.
        m_intRecordSize = Utilities.sizeof(m_structWaterFeed) + Len(m_IntFeedTarget) * m_intTotalSilo

        m_intTotalTableDataSize = 50 * m_intRecordSize

        ' The four m_list… collections describe the same columns by index, so each insert goes
        ' into all four at the same position.
        If m_objProgramSetup.FeedByQuantity Then
            m_intEndTimeColumn = 2
            m_listStrTableDevicesGroup.Insert(m_intEndTimeColumn, "TO_TIME")

            m_listenumTableDevicesGroup.Insert(m_intEndTimeColumn, COLUMN_TYPE.TO_TIME)
            m_listenumTableGroupsTypeOfIO.Insert(m_intEndTimeColumn, TypeOfIO.None)
            m_listenumTableGroupsCardsKind.Insert(m_intEndTimeColumn, CARD_KIND.Simple_Card)

            ' TO_TIME is inserted first, so IndexOf("Feed") already reflects that shift. Silo, or
            ' Auger in the other branch, then lands directly after Feed.
            m_intIndex = m_listStrTableDevicesGroup.IndexOf("Feed") + 1
            m_listStrTableDevicesGroup.Insert(m_intIndex, "Silo")

            m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.SILO)
            m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Output)
            m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.SiloCard)
        Else
            m_intIndex = m_listStrTableDevicesGroup.IndexOf("Feed") + 1
            m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")

            m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
            m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Input)
            m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.AugerCard)
        End If

        m_intTableTotalRows = 50

        CreateColumnsTemplates()

    End Sub

    Protected Overrides Sub CopyDataForReceive()

        m_intIndex = 1
        For iRow As Integer = 0 To 49

            m_structRowLayout = New RowLayout(m_listColumnTemplate)

            m_listDevicesValues = New List(Of Single)

            ' The record's start offset is saved so that a failed read can skip to the next
            ' record.
            Dim intRowStart As Integer = m_intIndex

            Try


                ' Silo targets are read before the fixed fields. They are converted for display
                ' and stored in silo order starting at index 0.
                For counter = 1 To m_intTotalSilo

                    Utilities.ElementConverterA(conv_buf, m_IntFeedTarget, DataDirection.Receive, m_intIndex)
                    m_listDevicesValues.Add(WeightToView(m_IntFeedTarget, False))
                Next

                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.Day, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.StartTime, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.EndTime, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.WaterDeviceInfo, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.FeedDeviceInfo, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.AugerDeviceInfo, DataDirection.Receive, m_intIndex)
                m_structRowLayout.AddColumn(COLUMN_TYPE.DAY, m_structWaterFeed.Day)
                m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, Utilities.FromNumToTime(m_structWaterFeed.StartTime))
                ' Only the columns that belong to the active mode are added. EndTime or
                ' AugerDeviceInfo is still read from the buffer, so the cursor stays aligned.
                If m_objProgramSetup.FeedByQuantity = 1 Then m_structRowLayout.AddColumn(COLUMN_TYPE.TO_TIME, Utilities.FromNumToTime(m_structWaterFeed.EndTime))
                m_structRowLayout.AddColumn(COLUMN_TYPE.WATER, m_structWaterFeed.WaterDeviceInfo)
                m_structRowLayout.AddColumn(COLUMN_TYPE.FEED, m_structWaterFeed.FeedDeviceInfo)

                If m_objProgramSetup.FeedByQuantity = 0 Then m_structRowLayout.AddColumn(COLUMN_TYPE.AUGER, m_structWaterFeed.AugerDeviceInfo)
                If m_objProgramSetup.FeedByQuantity = 1 Then m_structRowLayout.AddColumn(COLUMN_TYPE.SILO, m_listDevicesValues)

                m_listRowsData(iRow) = m_structRowLayout
            Catch ex As Exception
                ' On a failure the cursor jumps to the start of the next record. The row's entry
                ' in m_listRowsData is left as it was, and the loop continues.
                m_intIndex = intRowStart + m_intRecordSize

            End Try
        Next
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        m_intIndex = 1

        For iRow As Integer = 0 To 49
            m_structRowLayout = m_listRowsData(iRow)

            ' This list is indexed from 0 in silo order, matching how CopyDataForReceive filled
            ' it.
            m_listDevicesValues = m_structRowLayout.GetDeviceGroupData(COLUMN_TYPE.SILO)
            m_structWaterFeed.Day = m_structRowLayout.GetColumsData("DAY", 0)
            m_structWaterFeed.StartTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("FROM_TIME", 1))
            If m_objProgramSetup.FeedByQuantity = 1 Then m_structWaterFeed.EndTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("TO_TIME", m_intEndTimeColumn))
            m_structWaterFeed.WaterDeviceInfo = m_structRowLayout.GetDeviceGroupData(COLUMN_TYPE.WATER)
            m_structWaterFeed.FeedDeviceInfo = m_structRowLayout.GetDeviceGroupData(COLUMN_TYPE.FEED)
            If m_objProgramSetup.FeedByQuantity = 0 Then m_structWaterFeed.AugerDeviceInfo = m_structRowLayout.GetDeviceGroupData(COLUMN_TYPE.AUGER)

            ' A silo slot is passed for every silo in both modes, so the fixed fields always start
            ' at the same offset.
            For counter = 0 To m_intTotalSilo - 1

                m_IntFeedTarget = 0
                If m_objProgramSetup.FeedByQuantity = 1 Then
                    ' Quantity mode converts each displayed weight back to its transmit form
                    ' before writing it.
                    m_IntFeedTarget = WeightToTransmit(CType(m_listDevicesValues(counter), Single))
                    Utilities.ElementConverterA(conv_buf, m_IntFeedTarget, DataDirection.Transmit, m_intIndex)
                Else
                    Utilities.ElementConverterB(m_IntFeedTarget, m_intIndex) 'This is done so the m_intIndex is updated from previous parameters

                End If

            Next

            Utilities.ElementConverterA(conv_buf, m_structWaterFeed.Day, DataDirection.Transmit, m_intIndex)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed.StartTime, DataDirection.Transmit, m_intIndex)
            If m_objProgramSetup.FeedByQuantity = 1 Then
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.EndTime, DataDirection.Transmit, m_intIndex)
            Else
                ' EndTime is sent only in quantity mode and AugerDeviceInfo only in the other
                ' mode. The unused field goes through ElementConverterB, like the silo slots
                ' above, so field positions are the same in both layouts.
                Utilities.ElementConverterB(m_structWaterFeed.EndTime, m_intIndex)
            End If
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed.WaterDeviceInfo, DataDirection.Transmit, m_intIndex)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed.FeedDeviceInfo, DataDirection.Transmit, m_intIndex)
            If m_objProgramSetup.FeedByQuantity = 0 Then
                Utilities.ElementConverterA(conv_buf, m_structWaterFeed.AugerDeviceInfo, DataDirection.Transmit, m_intIndex)
            Else
                Utilities.ElementConverterB(m_structWaterFeed.AugerDeviceInfo, m_intIndex)
            End If

        Next
    End Sub


End Class

Public Class WaterAndFeedQuantity
    Inherits WaterAndFeed

    ''' <summary>
    ''' Differs from the parent only by the table command ID it sets before initialization.
    ''' </summary>
    Public Sub New()

        m_intTableCommandID = 217
    End Sub
End Class
