Imports DalnoMex

''' <summary>
''' Light table for feed days. Each record holds one device-info and value pair per connected dimmer
''' and light output, then the day, start time and end time.
''' </summary>
Public Class LightForFeedDaysNew
    Inherits WaterFeedLightBaseClassNew

    Private m_listIntIntensity As List(Of Byte)
    Private m_IntDimmerValue As Byte
    Private m_intTotalDimmers As Short
    Private m_intTotalLight As Short

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ''---Get the devices numbers according to the devices connected to the controller
        m_intTotalDimmers = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("LightDimmer", TypeOfIO.Output)
        ' Both counts must be set before the record size and device total below, which depend on
        ' them.
        m_intTotalLight = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Light", TypeOfIO.Output)

        'set the real table size
        'the string and value combinings
        'And the rest of the rec data 
        m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * (m_intTotalDimmers + m_intTotalLight)
        'silo and start and end time outside of the groups values
        m_intRecordSize += Utilities.sizeof(m_structDeviceData.Day) + Utilities.sizeof(m_structDeviceData.StartTime) + Utilities.sizeof(m_structDeviceData.EndTime)

        ' Fifty records, one per row, matching the row count set below. With 2 dimmers and 4
        ' lights a record holds 6 DeviceInfo plus Value pairs, then one Day, StartTime and
        ' EndTime.
        m_intTotalTableDataSize = m_intRecordSize * 50L

        'Set the total number of devices in the table
        m_intTotalConectedDevices = m_intTotalDimmers + m_intTotalLight

        'Put corresponding table caption
        If m_intTableCommandID = CommandIDRelatedToTables.LightNoFeedDays Then
            m_strTableCaption = Language.Item("PP_Light_NoFeedDays")
        ElseIf m_intTableCommandID = CommandIDRelatedToTables.LightFeedDays Then
            ' Command 207 gets the feed days caption only when feed cycle in cycle is on;
            ' otherwise the caption is left as it was.
            If m_boolFeedCycleInCycle Then m_strTableCaption = Language.Item("PP_Light_FeedDays")
        End If

        ''Set rows number
        m_intTableTotalRows = 50

        ''Create table columns templates
        Me.CreateColumnsTemplates()
    End Sub
End Class

Public Class LightForNoFeedDaysNew
    Inherits LightForFeedDaysNew

    ''' <summary>
    ''' Command 206 makes InitializeTable pick the no feed days caption.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = CommandIDRelatedToTables.LightNoFeedDays
    End Sub
End Class
