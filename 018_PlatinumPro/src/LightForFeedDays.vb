' Holds a 50-row light schedule table and converts it to and from the byte buffer conv_buf that
' the base class exchanges. InitializeTable must run first. It fixes the dimmer count, the record
' size and the caption, and builds the column templates that both copy methods depend on.
' CopyDataForReceive unpacks each record into a RowLayout in m_listRowsData. CopyDataForTransmit
' packs those rows back in the same field order. Both copy methods move through the buffer with
' the shared cursor m_intIndex and use m_structLight and m_IntDimmerValue as scratch space.
Imports DalnoMex

Public Class LightForFeedDays

    Inherits WaterFeedLightBaseClass

#Region "Structure"
    ''' <summary>
    ''' Fixed head of each light record. Its three fields are read and written in this order, ahead
    ''' of the per-dimmer bytes, and both copy methods must keep that order or every later field
    ''' shifts.
    ''' </summary>
    Structure structLightTable
        Dim Day As INT16
        Dim StartTime As Int16
        Dim LightDeviceInfo As Int16
    End Structure

#End Region

#Region "Declaration"
    Dim m_listIntIntensity As List(Of Byte)
    Dim m_structLight As structLightTable
    Dim m_IntDimmerValue As Byte
    ''' <summary>
    ''' Count of dimmer bytes per record, taken from the largest LightDimmer input group. It sets
    ''' the record size and the bound of both dimmer loops.
    ''' </summary>
    Dim m_intTotalDimmers As Int16
#End Region

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTotalDimmers = m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", TypeOfIO.Input)

        ' Len of a Byte is 1, so each dimmer adds one byte. For example, if sizeof reports 6 for
        ' the three Int16 fields and there are 4 dimmers, a record is 10 bytes and the table is
        ' 500.
        m_intRecordSize = Utilities.sizeof(m_structLight) + Len(m_IntDimmerValue) * m_intTotalDimmers

        m_intTotalTableDataSize = 50 * m_intRecordSize

        If m_intTableCommandID = CommandIDRelatedToTables.LightNoFeedDays Then
            m_strTableCaption = Language("PP_Light_NoFeedDays")
        ElseIf m_intTableCommandID = CommandIDRelatedToTables.LightFeedDays Then
            ' For LightFeedDays the caption is set only when the feed-cycle flag is on. Otherwise
            ' this method leaves the caption unchanged.
            If m_boolFeedCycleInCycle Then
                m_strTableCaption = Language("PP_Light_FeedDays")
            End If
        End If

        m_intTableTotalRows = 50

        CreateColumnsTemplates()

    End Sub

    Protected Overrides Sub CopyDataForReceive()

        ' The cursor starts at 1 and is carried through every converter call, so the 50 records
        ' are read back to back.
        m_intIndex = 1
        m_listRowsData = New Dictionary(Of Int16, RowLayout)
        For iRow As Integer = 0 To 49
            m_structRowLayout = New RowLayout(m_listColumnTemplate)

            m_listDevicesValues = New Dictionary(Of Int16, Byte)

            Try
                Utilities.ElementConverterA(conv_buf, m_structLight.Day, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structLight.StartTime, DataDirection.Receive, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structLight.LightDeviceInfo, DataDirection.Receive, m_intIndex)
                For iDimmer = 1 To m_intTotalDimmers
                    Utilities.ElementConverterA(conv_buf, m_IntDimmerValue, DataDirection.Receive, m_intIndex)
                    ' Dimmer values are keyed from 1. CopyDataForTransmit matches this by looking
                    ' up iDimmer + 1.
                    m_listDevicesValues.Add(iDimmer, m_IntDimmerValue)
                Next

                m_structRowLayout.AddColumn(COLUMN_TYPE.DAY, m_structLight.Day)
                m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, Utilities.FromNumToTime(m_structLight.StartTime))
                m_structRowLayout.AddColumn(COLUMN_TYPE.LIGHT, m_structLight.LightDeviceInfo)
                m_structRowLayout.AddColumn(COLUMN_TYPE.LIGHT_DIMMER, m_listDevicesValues)
                m_listRowsData(iRow) = m_structRowLayout
            Catch ex As Exception
                ' A failed read is rethrown, so one bad record ends the whole receive.
                Throw
            End Try
        Next
    End Sub
    Protected Overrides Sub CopyDataForTransmit()
        Dim bExists As Boolean
        Dim bIsValue As Boolean
        m_intIndex = 1
        For iRow As Integer = 0 To 49
            ' The dictionary indexer raises an exception if any row from 0 to 49 is absent.
            m_structRowLayout = m_listRowsData(iRow)

            m_structLight.Day = m_structRowLayout.GetColumsData("DAY", 0)
            m_structLight.StartTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("FROM_TIME", 1))
            m_structLight.LightDeviceInfo = m_structRowLayout.GetDeviceGroupData(COLUMN_TYPE.LIGHT)
            m_listDevicesValues = m_structRowLayout.GetDeviceGroupData(COLUMN_TYPE.LIGHT_DIMMER)


            Utilities.ElementConverterA(conv_buf, m_structLight.Day, DataDirection.Transmit, m_intIndex)
            Utilities.ElementConverterA(conv_buf, m_structLight.StartTime, DataDirection.Transmit, m_intIndex)
            Utilities.ElementConverterA(conv_buf, m_structLight.LightDeviceInfo, DataDirection.Transmit, m_intIndex)
            For iDimmer = 0 To m_intTotalDimmers - 1
                ' Every dimmer slot is written. A missing dictionary or key sends 0, so each
                ' record keeps its full length.
                m_IntDimmerValue = 0
                bExists = Not m_listDevicesValues Is Nothing
                If bExists Then
                    bIsValue = m_listDevicesValues.containskey(iDimmer + 1)
                    If bIsValue Then
                        m_IntDimmerValue = CType(m_listDevicesValues(iDimmer + 1), Byte)
                    End If
                End If

                Utilities.ElementConverterA(conv_buf, m_IntDimmerValue, DataDirection.Transmit, m_intIndex)
            Next

        Next
    End Sub

End Class

Public Class LightForNoFeedDays
    Inherits LightForFeedDays

    ''' <summary>
    ''' Differs from the parent only by the command ID it sets. InitializeTable uses that ID to
    ''' select the no-feed-days caption.
    ''' </summary>
    Public Sub New()

        m_intTableCommandID = CommandIDRelatedToTables.LightNoFeedDays
    End Sub
End Class
