' Supplies the ordered column-name layout for a controller's history records and holds the
' configuration objects that go with it. Callers inject a devices-groups manager and a
' configurator through properties. The configurator setter immediately pulls the program setup, IO
' map and hardware setup from it, and logs any failure instead of throwing. The HistoryViewItems
' setter discards the list it is given. It rebuilds the list from the inherited memory version and
' the temperature-sensor count that the devices-groups manager reports, so that manager must be
' assigned first.
Imports DevicesGroupsManager
Imports DalnoMex
Imports ControllerConfiguration
Imports SolnoLio

''' <summary>
''' Extends cHistoryTable and reads its m_intMemoryVersion, m_intControllerID and
''' m_intTableCommandID fields, which must be populated by the base class before the properties
''' below are used.
''' </summary>
Public Class cPlatinumProHistoryTable
    Inherits cHistoryTable

    ''' <summary>
    ''' Must be set through DevicesGroupsManager before HistoryViewItems is assigned, because that
    ''' setter calls MaxDevicesInGroup on it and a Nothing reference throws there.
    ''' </summary>
    Protected m_objDevicesGroupsManager As cDevicesGroupsManager

    ''' <summary>
    ''' Set only through the Configurator property, which also refreshes the three configuration
    ''' fields below from it.
    ''' </summary>
    Protected m_objConfigurator As clsControllerConfiguratorManager

    ''' <summary>
    ''' These three hold what the Configurator setter last fetched; if a fetch throws, that field
    ''' keeps its previous value.
    ''' </summary>
    Protected m_objProgramSetup As cProgramConfigData
    Protected m_objIOMap As IOMap
    Protected m_objHardwareSetup As CardsConfigData

    ''' <summary>
    ''' Backing list for HistoryViewItems; it stays Nothing until the setter first runs and is
    ''' replaced by a fresh list on every set.
    ''' </summary>
    Protected m_listStrHistoryViewItems As List(Of String)

    ''' <summary>
    ''' The value passed to the setter is ignored: the column list is chosen from the memory version
    ''' and the sensor count, so any assignment, even of Nothing, simply triggers a rebuild.
    ''' </summary>
    Public Property HistoryViewItems As List(Of String)
        Get
            Return m_listStrHistoryViewItems
        End Get
        Set(ByVal value As List(Of String))

            ' CByte throws OverflowException for a count outside 0 to 255; only the exact counts 6
            ' and 18 get their own layouts below, any other count gets the 36-sensor layout.
            Dim TotalNumOfDevices As Byte = CByte(m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature", TypeOfIO.SENSOR))

            ' Versions 1 to 10 use one fixed layout whatever the sensor count; 11 to 17 add the
            ' WOD triple; every other version, including 0 and negative values, takes the last
            ' branch, which also adds the AMMONIA triple.
            If m_intMemoryVersion >= 1 And m_intMemoryVersion <= 10 Then
                ' 81 names: 3 header fields, the house temperature triple, sensors 1 to 18 as
                ' MIN/AVG/MAX triples (54 names), attic, outside, three humidity triples, CO2,
                ' then WATER_CON, FEED_CON and LEVEL. CO2 is ordered MIN, MAX, AVG, unlike every
                ' other triple, so anything mapping values by position must keep this order.
                value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "TEMP_7_MIN", "TEMP_7_AVG", "TEMP_7_MAX", "TEMP_8_MIN", "TEMP_8_AVG", "TEMP_8_MAX", "TEMP_9_MIN", "TEMP_9_AVG", "TEMP_9_MAX", "TEMP_10_MIN", "TEMP_10_AVG", "TEMP_10_MAX", "TEMP_11_MIN", "TEMP_11_AVG", "TEMP_11_MAX", "TEMP_12_MIN", "TEMP_12_AVG", "TEMP_12_MAX", "TEMP_13_MIN", "TEMP_13_AVG", "TEMP_13_MAX", "TEMP_14_MIN", "TEMP_14_AVG", "TEMP_14_MAX", "TEMP_15_MIN", "TEMP_15_AVG", "TEMP_15_MAX", "TEMP_16_MIN", "TEMP_16_AVG", "TEMP_16_MAX", "TEMP_17_MIN", "TEMP_17_AVG", "TEMP_17_MAX", "TEMP_18_MIN", "TEMP_18_AVG", "TEMP_18_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL"})
            ElseIf m_intMemoryVersion >= 11 And m_intMemoryVersion <= 17 Then

                ' With 6 sensors the list has 6 sensor triples and 48 names; 18 sensors give 84
                ' names; any other count, for example 12, falls to Case Else and gets 36 sensor
                ' triples, 138 names.
                Select Case TotalNumOfDevices
                    Case 6

                        value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL", "WOD_MIN", "WOD_AVG", "WOD_MAX"})

                    Case 18

                        value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "TEMP_7_MIN", "TEMP_7_AVG", "TEMP_7_MAX", "TEMP_8_MIN", "TEMP_8_AVG", "TEMP_8_MAX", "TEMP_9_MIN", "TEMP_9_AVG", "TEMP_9_MAX", "TEMP_10_MIN", "TEMP_10_AVG", "TEMP_10_MAX", "TEMP_11_MIN", "TEMP_11_AVG", "TEMP_11_MAX", "TEMP_12_MIN", "TEMP_12_AVG", "TEMP_12_MAX", "TEMP_13_MIN", "TEMP_13_AVG", "TEMP_13_MAX", "TEMP_14_MIN", "TEMP_14_AVG", "TEMP_14_MAX", "TEMP_15_MIN", "TEMP_15_AVG", "TEMP_15_MAX", "TEMP_16_MIN", "TEMP_16_AVG", "TEMP_16_MAX", "TEMP_17_MIN", "TEMP_17_AVG", "TEMP_17_MAX", "TEMP_18_MIN", "TEMP_18_AVG", "TEMP_18_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL", "WOD_MIN", "WOD_AVG", "WOD_MAX"})

                    Case Else

                        value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "TEMP_7_MIN", "TEMP_7_AVG", "TEMP_7_MAX", "TEMP_8_MIN", "TEMP_8_AVG", "TEMP_8_MAX", "TEMP_9_MIN", "TEMP_9_AVG", "TEMP_9_MAX", "TEMP_10_MIN", "TEMP_10_AVG", "TEMP_10_MAX", "TEMP_11_MIN", "TEMP_11_AVG", "TEMP_11_MAX", "TEMP_12_MIN", "TEMP_12_AVG", "TEMP_12_MAX", "TEMP_13_MIN", "TEMP_13_AVG", "TEMP_13_MAX", "TEMP_14_MIN", "TEMP_14_AVG", "TEMP_14_MAX", "TEMP_15_MIN", "TEMP_15_AVG", "TEMP_15_MAX", "TEMP_16_MIN", "TEMP_16_AVG", "TEMP_16_MAX", "TEMP_17_MIN", "TEMP_17_AVG", "TEMP_17_MAX", "TEMP_18_MIN", "TEMP_18_AVG", "TEMP_18_MAX", "TEMP_19_MIN", "TEMP_19_AVG", "TEMP_19_MAX", "TEMP_20_MIN", "TEMP_20_AVG", "TEMP_20_MAX", "TEMP_21_MIN", "TEMP_21_AVG", "TEMP_21_MAX", "TEMP_22_MIN", "TEMP_22_AVG", "TEMP_22_MAX", "TEMP_23_MIN", "TEMP_23_AVG", "TEMP_23_MAX", "TEMP_24_MIN", "TEMP_24_AVG", "TEMP_24_MAX", "TEMP_25_MIN", "TEMP_25_AVG", "TEMP_25_MAX", "TEMP_26_MIN", "TEMP_26_AVG", "TEMP_26_MAX", "TEMP_27_MIN", "TEMP_27_AVG", "TEMP_27_MAX", "TEMP_28_MIN", "TEMP_28_AVG", "TEMP_28_MAX", "TEMP_29_MIN", "TEMP_29_AVG", "TEMP_29_MAX", "TEMP_30_MIN", "TEMP_30_AVG", "TEMP_30_MAX", "TEMP_31_MIN", "TEMP_31_AVG", "TEMP_31_MAX", "TEMP_32_MIN", "TEMP_32_AVG", "TEMP_32_MAX", "TEMP_33_MIN", "TEMP_33_AVG", "TEMP_33_MAX", "TEMP_34_MIN", "TEMP_34_AVG", "TEMP_34_MAX", "TEMP_35_MIN", "TEMP_35_AVG", "TEMP_35_MAX", "TEMP_36_MIN", "TEMP_36_AVG", "TEMP_36_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL", "WOD_MIN", "WOD_AVG", "WOD_MAX"})

                End Select

            Else

                ' Same three sensor layouts as the 11 to 17 branch with AMMONIA_MIN, AMMONIA_AVG
                ' and AMMONIA_MAX appended at the end, giving 51, 87 and 141 names.
                Select Case TotalNumOfDevices
                    Case 6

                        value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL", "WOD_MIN", "WOD_AVG", "WOD_MAX", "AMMONIA_MIN", "AMMONIA_AVG", "AMMONIA_MAX"})

                    Case 18

                        value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "TEMP_7_MIN", "TEMP_7_AVG", "TEMP_7_MAX", "TEMP_8_MIN", "TEMP_8_AVG", "TEMP_8_MAX", "TEMP_9_MIN", "TEMP_9_AVG", "TEMP_9_MAX", "TEMP_10_MIN", "TEMP_10_AVG", "TEMP_10_MAX", "TEMP_11_MIN", "TEMP_11_AVG", "TEMP_11_MAX", "TEMP_12_MIN", "TEMP_12_AVG", "TEMP_12_MAX", "TEMP_13_MIN", "TEMP_13_AVG", "TEMP_13_MAX", "TEMP_14_MIN", "TEMP_14_AVG", "TEMP_14_MAX", "TEMP_15_MIN", "TEMP_15_AVG", "TEMP_15_MAX", "TEMP_16_MIN", "TEMP_16_AVG", "TEMP_16_MAX", "TEMP_17_MIN", "TEMP_17_AVG", "TEMP_17_MAX", "TEMP_18_MIN", "TEMP_18_AVG", "TEMP_18_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL", "WOD_MIN", "WOD_AVG", "WOD_MAX", "AMMONIA_MIN", "AMMONIA_AVG", "AMMONIA_MAX"})

                    Case Else

                        value = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "TEMP_1_MIN", "TEMP_1_AVG", "TEMP_1_MAX", "TEMP_2_MIN", "TEMP_2_AVG", "TEMP_2_MAX", "TEMP_3_MIN", "TEMP_3_AVG", "TEMP_3_MAX", "TEMP_4_MIN", "TEMP_4_AVG", "TEMP_4_MAX", "TEMP_5_MIN", "TEMP_5_AVG", "TEMP_5_MAX", "TEMP_6_MIN", "TEMP_6_AVG", "TEMP_6_MAX", "TEMP_7_MIN", "TEMP_7_AVG", "TEMP_7_MAX", "TEMP_8_MIN", "TEMP_8_AVG", "TEMP_8_MAX", "TEMP_9_MIN", "TEMP_9_AVG", "TEMP_9_MAX", "TEMP_10_MIN", "TEMP_10_AVG", "TEMP_10_MAX", "TEMP_11_MIN", "TEMP_11_AVG", "TEMP_11_MAX", "TEMP_12_MIN", "TEMP_12_AVG", "TEMP_12_MAX", "TEMP_13_MIN", "TEMP_13_AVG", "TEMP_13_MAX", "TEMP_14_MIN", "TEMP_14_AVG", "TEMP_14_MAX", "TEMP_15_MIN", "TEMP_15_AVG", "TEMP_15_MAX", "TEMP_16_MIN", "TEMP_16_AVG", "TEMP_16_MAX", "TEMP_17_MIN", "TEMP_17_AVG", "TEMP_17_MAX", "TEMP_18_MIN", "TEMP_18_AVG", "TEMP_18_MAX", "TEMP_19_MIN", "TEMP_19_AVG", "TEMP_19_MAX", "TEMP_20_MIN", "TEMP_20_AVG", "TEMP_20_MAX", "TEMP_21_MIN", "TEMP_21_AVG", "TEMP_21_MAX", "TEMP_22_MIN", "TEMP_22_AVG", "TEMP_22_MAX", "TEMP_23_MIN", "TEMP_23_AVG", "TEMP_23_MAX", "TEMP_24_MIN", "TEMP_24_AVG", "TEMP_24_MAX", "TEMP_25_MIN", "TEMP_25_AVG", "TEMP_25_MAX", "TEMP_26_MIN", "TEMP_26_AVG", "TEMP_26_MAX", "TEMP_27_MIN", "TEMP_27_AVG", "TEMP_27_MAX", "TEMP_28_MIN", "TEMP_28_AVG", "TEMP_28_MAX", "TEMP_29_MIN", "TEMP_29_AVG", "TEMP_29_MAX", "TEMP_30_MIN", "TEMP_30_AVG", "TEMP_30_MAX", "TEMP_31_MIN", "TEMP_31_AVG", "TEMP_31_MAX", "TEMP_32_MIN", "TEMP_32_AVG", "TEMP_32_MAX", "TEMP_33_MIN", "TEMP_33_AVG", "TEMP_33_MAX", "TEMP_34_MIN", "TEMP_34_AVG", "TEMP_34_MAX", "TEMP_35_MIN", "TEMP_35_AVG", "TEMP_35_MAX", "TEMP_36_MIN", "TEMP_36_AVG", "TEMP_36_MAX", "ATTIC_MIN", "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG", "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN", "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL", "WOD_MIN", "WOD_AVG", "WOD_MAX", "AMMONIA_MIN", "AMMONIA_AVG", "AMMONIA_MAX"})

                End Select

            End If

            ' The previous list is passed to Utilities.DisposeObject before being replaced. The
            ' getter later hands out the stored list itself, not a copy, so a caller that edits it
            ' changes the table's layout until the next set.
            If Not IsNothing(value) Then
                Utilities.DisposeObject(m_listStrHistoryViewItems)
                m_listStrHistoryViewItems = New List(Of String)(value)
            End If


        End Set
    End Property

    ''' <summary>
    ''' Empty constructor: dependencies arrive through properties, with DevicesGroupsManager
    ''' required before HistoryViewItems is set; Configurator can be assigned independently.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property Configurator As clsControllerConfiguratorManager
        Get
            Return m_objConfigurator
        End Get
        Set(ByVal value As clsControllerConfiguratorManager)

            ' Each step has its own Try, so a failure fetching one configuration does not stop the
            ' others. Errors are written through Utilities.WriteErrorToFile with the type name,
            ' property name, controller ID, table command ID and exception text, and nothing is
            ' rethrown to the caller.
            Try
                m_objConfigurator = value
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", Me.m_intControllerID, Me.m_intTableCommandID, "While trying to assign Manager:" & vbCrLf & ex.ToString)
            End Try

            Try
                ' If value is Nothing, this call and the next two throw and are logged, and the
                ' three fields keep whatever they held before.
                m_objProgramSetup = m_objConfigurator.GetConfiguration(ConfigurationType.Setup)
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", Me.m_intControllerID, Me.m_intTableCommandID, "While trying to assign Program Setup:" & vbCrLf & ex.ToString)
            End Try

            Try
                m_objIOMap = m_objConfigurator.GetConfiguration(ConfigurationType.IOMap)
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", Me.m_intControllerID, Me.m_intTableCommandID, "While trying to assign IO Map:" & vbCrLf & ex.ToString)
            End Try

            Try
                m_objHardwareSetup = m_objConfigurator.GetConfiguration(ConfigurationType.HardwareSetup)
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", Me.m_intControllerID, Me.m_intTableCommandID, "While trying to assign Hardware Setup:" & vbCrLf & ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Plain setter with no validation; assigning Nothing here makes the next HistoryViewItems
    ''' assignment throw inside its setter.
    ''' </summary>
    Public Property DevicesGroupsManager As cDevicesGroupsManager
        Get
            Return m_objDevicesGroupsManager
        End Get
        Set(ByVal value As cDevicesGroupsManager)
            m_objDevicesGroupsManager = value
        End Set
    End Property

    Protected Overrides Sub AddReceivedRecordToDB()
    End Sub

    Protected Overrides Sub SetLanguageColumns()

    End Sub

End Class
