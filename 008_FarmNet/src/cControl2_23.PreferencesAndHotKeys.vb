' Holds this controller's table preferences and builds the hot-key tables it shows. CreateHotKey
' passes an empty table reference to CreateRequestedHotKey, which fills it by hot-key number and
' prepares it. It then registers the caller's three callbacks with the hot-key manager and hands
' the table to that manager. The shared _TableRelatedObjectList is rebuilt on every request,
' because InitializeTable reads it to set up the new table. RemoveHotKeyTable passes the removal
' straight to the same manager.
Imports Ralsator
Imports SolnoLio
Imports DalnoMex

Partial Public Class cControl2_23
    Inherits BasePlatinumController

#Region "Parameters & Enums"

    ''' <summary>
    ''' Preference values for this controller, kept as public fields and properties; the constructor
    ''' passes its argument unchanged to the base initiator.
    ''' </summary>
    Public Class PP2_23TablesPreferencesInitiatorObj
        Inherits TablesPreferencesInitiator

        ''' <summary>
        ''' Starts with two entries, both zero, because New Single(1) {} creates an array with
        ''' indexes 0 and 1.
        ''' </summary>
        Public FeedInventory As List(Of Single) = New List(Of Single)(New Single(1) {})
        ''' <summary>
        ''' This field and the next have no As clause, so they are typed as Object.
        ''' </summary>
        Public NofAnalogInputCards
        Public PlatinumVersion301AndUp
        Public PressureCardFailed As DalnoMex.YES_NO

        Private m_objRelaysCardInfo As List(Of Object)
        Public ArmControllerType As Boolean
        Public FeedCycleInCycle As Boolean
        Public CurveSelector As Integer
        Public MinimumVentilation As DalnoMex.YES_NO
        Public NaturalVentilation As DalnoMex.YES_NO
        Public TunnelVentilation As DalnoMex.YES_NO
        Public LevelControl As DalnoMex.LevelControl
        Public GrowingZone As Byte
        Public NumberOfSilos As Byte
        Public SiloSelected As Boolean
        ''' <summary>
        ''' The setter stores a new list filled from the given one, so later changes to the caller's
        ''' list do not reach it; assigning Nothing is ignored and the stored list stays.
        ''' </summary>
        Public Property RelaysCardInfo As List(Of Object)
            Get
                If Not (m_objRelaysCardInfo Is Nothing) Then
                    Return m_objRelaysCardInfo
                End If

                Return Nothing
            End Get
            Set(value As List(Of Object))
                If Not IsNothing(value) Then
                    m_objRelaysCardInfo = New List(Of Object)
                    m_objRelaysCardInfo.AddRange(value.ToArray())
                End If

            End Set
        End Property
        Private m_intListRelaySwitchCardType As List(Of DalnoMex.SWITCHED_CARD_TYPE)
        ''' <summary>
        ''' Same copy-on-set rule as RelaysCardInfo, filled item by item; assigning Nothing leaves
        ''' the current list in place.
        ''' </summary>
        Public Property ListRelaySwitchCardType As List(Of DalnoMex.SWITCHED_CARD_TYPE)
            Get
                If Not (m_intListRelaySwitchCardType Is Nothing) Then
                    Return m_intListRelaySwitchCardType
                End If
                Return Nothing
            End Get
            Set(ByVal value As List(Of DalnoMex.SWITCHED_CARD_TYPE))
                If Not IsNothing(value) Then
                    m_intListRelaySwitchCardType = New List(Of DalnoMex.SWITCHED_CARD_TYPE)
                    For i As Integer = 0 To value.Count - 1
                        m_intListRelaySwitchCardType.Add(value(i))
                    Next
                End If
            End Set
        End Property

        Public ProductionType As DalnoMex.PP_ProductionType
        Public FeedScale As DalnoMex.FeedScale
        Public MemoryVersion As Short
        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub

        ''' <summary>
        ''' The base is disposed first, then the feed inventory, then each relay card entry is set
        ''' to Nothing before the list itself is dropped.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            DisposeObject(FeedInventory)
            If Not (m_objRelaysCardInfo Is Nothing) Then
                ' On an empty list the upper bound is -1, so the loop body does not run.
                For i As Short = 0 To CShort(m_objRelaysCardInfo.Count - 1)
                    m_objRelaysCardInfo(i) = Nothing
                Next
            End If
            m_objRelaysCardInfo = Nothing

            ListRelaySwitchCardType = Nothing
        End Sub
    End Class

    Protected Enum MinimumVentUseMode
        Vent
        Tunnel
    End Enum


#End Region

#Region "Hot_Key"

    ''' <summary>
    ''' Fills HotKeyTable by reference and rebuilds the shared related-object list that the table
    ''' will use during initialization.
    ''' </summary>
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)
        Try


            ' Must run first, or objects left from the previous hot key would also be passed to
            ' the new table.
            ClearTableRelatedObjectsList()

            ' Each number selects a table and its related objects: for example, 1 gives the curve
            ' status table with four objects ending in ZeroPressure, 4 gives only MainScreen, and
            ' 5 gives none.
            Select Case hot_key
                Case 0 'Temp And Humidity
                    HotKeyTable = New HK_TempAndHumidity()
                    _TableRelatedObjectList.Add(New MainScreen())
                    _TableRelatedObjectList.Add(New HotKeyFlag())
                    _TableRelatedObjectList.Add(New Setup())

                Case 1 'Curve Status
                    HotKeyTable = New HK_CurveStatus()
                    _TableRelatedObjectList.Add(New MainScreen())
                    _TableRelatedObjectList.Add(New HotKeyFlag())
                    _TableRelatedObjectList.Add(New Setup())
                    _TableRelatedObjectList.Add(New ZeroPressure())
                Case 2 'Curtain
                    HotKeyTable = New HK_CurtainPosition()
                    _TableRelatedObjectList.Add(New MainScreen())
                    _TableRelatedObjectList.Add(New HotKeyFlag())
                    _TableRelatedObjectList.Add(New Setup())

                Case 3 ' Bird Scales
                    HotKeyTable = New HK_BirdScales()
                    _TableRelatedObjectList.Add(New MainScreen())
                    _TableRelatedObjectList.Add(New HotKeyFlag())
                    _TableRelatedObjectList.Add(New Setup())
                    _TableRelatedObjectList.Add(New GlobalSetting())
                Case 4 'Light Status
                    HotKeyTable = New HK_LightStatus()
                    _TableRelatedObjectList.Add(New MainScreen())
                Case 5 ' _Analog_Status
                    HotKeyTable = New HK_AnalogStatus()
                ' Any other number shows a message and leaves HotKeyTable as it was passed in,
                ' which from CreateHotKey is Nothing.
                Case Else
                    MessageBox.Show("No Hot Key!   ", g_frmMainForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select

            ' The configuration, initialization and log steps run only when a table was created.
            If Not (HotKeyTable Is Nothing) Then

                InitiateRelatedTable()

                m_objTablesConfigurator.LangCollection = m_objLanguageControl
                ' The caption is the table's ToString text, the same text that is written to the
                ' log below.
                m_objTablesConfigurator.tablecaption = HotKeyTable.ToString

                HotKeyTable.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)             ' to add the sensor list for that table

                ' Removes the text Ralsator from the table name so the log entry is shorter.
                WriteLoggerFile("2.23 Controller", "CreateRequestedHotKey", ControlNumber, 0, "Create Hot Key:" & HotKeyTable.ToString.Replace("Ralsator", ""))
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller continues with whatever
            ' HotKeyTable holds.
            WriteErrorToFile("2.23 Controller", "CreateRequestedHotKey", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the table from CreateRequestedHotKey after registering the callbacks, so an unknown
    ''' number returns Nothing.
    ''' </summary>
    Public Overrides Function CreateHotKey(ByVal HotKeyNumber As Byte, ByVal HotKeyReadCompleteOK As Action(Of Integer()),
                                           ByVal HotKeyReadCompleteFailed As Action(Of Integer()),
                                           ByVal HotKeyRemoved As Action(Of Integer())) As Object
        Dim HotKeyTable As cTable = Nothing
        CreateRequestedHotKey(HotKeyNumber, HotKeyTable)
        ' The three callbacks are registered on every call, before the table is added.
        m_objHotKeyManager.RegisterForReadCompleteOKAction(HotKeyReadCompleteOK)
        m_objHotKeyManager.RegisterForReadFailedAction(HotKeyReadCompleteFailed)
        m_objHotKeyManager.RegisterForHotKeyRemoved(HotKeyRemoved)
        ' The table is added under this controller's number and the hot-key number.
        m_objHotKeyManager.AddHotKeyTable(HotKeyTable, m_intControllerNumber, HotKeyNumber)
        Return HotKeyTable
    End Function

    ''' <summary>
    ''' Returns the manager's result directly for the given table name, house and hot-key number.
    ''' </summary>
    Public Overrides Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean
        Return m_objHotKeyManager.RemoveHotKeyTable(HotKeyTableName, HouseID, HotKeyNumber)
    End Function

#End Region

End Class
