' Presents relay cards and relay states as properties instead of grid rows. InitializeTable picks
' SwitchCards, MainScreen and RelayLayout out of the related objects, and nearly every member
' reads through them, so it must run first. ReadData and CopyData forward to those three objects,
' and ReadData stops at the first one that fails. RelayImage maps a card's type and a relay's
' status to an image index from 0 to 3. The label properties, with SetRelayLabels and
' SetCardLabels, give the texts shown beside relays and cards. The grid overrides do nothing.
Imports DalnoMex
Public Class RelaysTest
    Inherits SolnoLio.cTable

    Private m_objSwitches As SwitchCards
    Private m_objMainScreen As MainScreen
    Private m_objRelay_layout As RelayLayout

    'Related to the RelayImage
    Default Public ReadOnly Property SwitchCardType(ByVal index As Integer) As RelayCardType
        Get
            ' As the default property, it lets callers write table(card) to get the card type,
            ' read through the default member of m_objSwitches.
            Return m_objSwitches(index)
        End Get
    End Property

    'Related to the RelayName
    Public ReadOnly Property RelayName(ByVal index As Integer) As String
        Get
            ' Make sure that there is a relay
            If (m_objRelay_layout(index) = Relays.NONE) Then
                Return ""
            End If

            ' The key is built from the layout's numeric relay code, so a code of 3 gives
            ' "PPE_Relay_Test3".
            Return Language("PPE_Relay_Test" & CByte(m_objRelay_layout(index))).ToString
        End Get
    End Property

    'Related to the relay image at the MainScreen
    Public ReadOnly Property RelayImage(ByVal index As Integer, ByVal card_num As Integer) As Integer
        Get
            'Figure out the default image and the Card Type
            Select Case m_objSwitches.CardsType(card_num)
                Case RelayCardType.NONE
                    Return 0

                Case RelayCardType.BIPOLAR_TYPE1
                    'Main relay
                    Select Case (Me.m_objMainScreen.Output(index, m_intControllerID))
                        ' On type-1 bipolar cards CLOSED gives 1 and OPENED gives 2, the reverse
                        ' of the type-2 and latched mapping below. Closed by ADAMS or COM gives 3.
                        Case RelayStatus.CLOSED
                            Return 1

                        Case RelayStatus.CLOSED_BY_ADAMS, RelayStatus.CLOSED_BY_COM
                            Return 3
                        Case RelayStatus.OPENED

                            Return 2

                        Case Else
                            Return 0 '(unknown closed/open) - Green
                    End Select

                Case RelayCardType.BIPOLAR_TYPE2, RelayCardType.LATCHED

                    ' The statuses are the same as above, but CLOSED and OPENED swap images:
                    ' closed is 2 and open is 1.
                    Select Case (Me.m_objMainScreen.Output(index, m_intControllerID))
                        Case RelayStatus.CLOSED
                            Return 2   'Closed
                        Case RelayStatus.CLOSED_BY_ADAMS, RelayStatus.CLOSED_BY_COM
                            Return 3
                        Case RelayStatus.OPENED
                            Return 1  ' Open
                        Case Else
                            Return 0 '(unknown closed/open) 
                    End Select

                Case RelayCardType.OLIFTING, RelayCardType.SLIDER

                    ' Relays on these cards repeat in groups of five, and index Mod 5 picks the
                    ' role. For example, index 7 gives 2, a close/open relay, and index 10 gives
                    ' 0, the combined relay.
                    Select Case index Mod 5

                        Case 1, 3 'Manual - auto relay
                            'This relay doesn't easy to read - happy here means disable
                            Select Case (Me.m_objMainScreen.Output(index, m_intControllerID))
                                ' Manual/auto relays show 1 whether closed or opened.
                                Case RelayStatus.CLOSED, RelayStatus.OPENED
                                    Return 1

                                Case RelayStatus.CLOSED_BY_ADAMS, RelayStatus.CLOSED_BY_COM
                                    Return 3

                                Case Else
                                    Return 0 '(unknown closed/open) 
                            End Select

                        Case 2, 4 'close / open

                            ' Only an open driven by COM or ADAMS gives 0. Every other status,
                            ' including plain OPENED, gives 2.
                            Select Case (Me.m_objMainScreen.Output(index, m_intControllerID))
                                Case RelayStatus.OPENED_BY_COM, RelayStatus.OPENED_BY_ADAMS
                                    Return 0
                                Case Else
                                    Return 2
                            End Select

                        Case 0
                            ' Uses the same mapping as a type-1 bipolar card.
                            Select Case (Me.m_objMainScreen.Output(index, m_intControllerID))
                                ' The combined Relay
                                Case RelayStatus.CLOSED_BY_ADAMS, RelayStatus.CLOSED_BY_COM
                                    Return 3
                                Case RelayStatus.OPENED
                                    Return 2
                                Case RelayStatus.CLOSED
                                    Return 1
                                Case Else
                                    Return 0 '(unknown closed/open) - Green
                            End Select
                    End Select

            End Select


        End Get
    End Property

    'Related to maybe the RelayLight
    Public ReadOnly Property RelayLight(ByVal index As Integer) As Byte
        Get
            ' Lit (1) only for CLOSED or CLOSED_BY_ADAMS. CLOSED_BY_COM and every other status
            ' give 0.
            Select Case (Me.m_objMainScreen.Output(index, m_intControllerID))
                Case RelayStatus.CLOSED, RelayStatus.CLOSED_BY_ADAMS
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    'Related to the RelayLabels at the On/Off tab
    Public ReadOnly Property ShowRelayLabels(relay_num As Integer, card_num As Integer) As Boolean
        Get
            ' Labels show only on OLIFTING and SLIDER cards. There, any non-negative relay_num
            ' passes the 0 to 4 check. Role 0 relays are therefore made visible but get empty
            ' texts from RelayUpperLabel and RelayLowerLabel.
            Select Case Me.SwitchCardType(card_num)
                Case RelayCardType.OLIFTING, RelayCardType.SLIDER
                    Select Case (relay_num Mod 5)
                        Case 0 To 4
                            Return True
                        Case Else
                            Return False

                    End Select
            End Select
            Return False

        End Get
    End Property
    Public ReadOnly Property RelayUpperLabel(relay_num As Integer) As String
        Get
            ' Uses the same Mod 5 roles as RelayImage: 1 and 3 are manual/auto, 2 and 4 are
            ' close/open, and role 0 gets no text.
            Select Case (relay_num Mod 5)
                Case 1, 3
                    Return "Manual"
                Case 2, 4
                    Return "Close"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property RelayLowerLabel(relay_num As Integer) As String
        Get
            Select Case (relay_num Mod 5)
                Case 1, 3
                    Return "Auto"
                Case 2, 4
                    Return "Open"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    'Related to Upper Card Label at the On/Off tab
    Public ReadOnly Property CardLabelUpper(card_num As Integer) As String
        Get
            ' Upper and middle texts are swapped between card families. Type-2 bipolar and latched
            ' cards read Off then On, and the other named types read On then Off, like the swapped
            ' CLOSED/OPENED images in RelayImage.
            Select Case (Me.SwitchCardType(card_num))
                Case RelayCardType.BIPOLAR_TYPE2, RelayCardType.LATCHED
                    Return "Off"

                Case RelayCardType.BIPOLAR_TYPE1, RelayCardType.OLIFTING, RelayCardType.SLIDER
                    Return "On"

                Case Else
                    Return ""
            End Select

        End Get

    End Property

    'Related to Middle Card Label at the On/Off tab
    Public ReadOnly Property CardLabelMiddle(card_num As Integer) As String
        Get
            Select Case (Me.SwitchCardType(card_num))
                Case RelayCardType.BIPOLAR_TYPE2, RelayCardType.LATCHED
                    Return "On"
                Case RelayCardType.BIPOLAR_TYPE1, RelayCardType.OLIFTING, RelayCardType.SLIDER
                    Return "Off"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    'Related to Lower Card Label at the On/Off tab
    Public ReadOnly Property CardLabelLower(card_num As Integer) As String
        Get
            ' Every card type except NONE gets "Auto", including types not named in the other
            ' label properties.
            Select Case (Me.SwitchCardType(card_num))

                Case RelayCardType.NONE
                    Return ""

                Case Else
                    Return "Auto"
            End Select
        End Get

    End Property
    'Related to SwitchCards Because the DataTable
    Public ReadOnly Property GetSwitches() As SwitchCards
        Get
            Return m_objSwitches
        End Get

    End Property
    Public ReadOnly Property GetRelayLayout() As RelayLayout
        Get
            Return m_objRelay_layout
        End Get

    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        ' Objects are picked by exact runtime type name, and objects with any other name are
        ' ignored. A missing one leaves its field Nothing, and the properties, ReadData and
        ' CopyData all depend on these fields.
        For k As Integer = 0 To (_RelatedObjects.Count - 1) Step 1
            Select Case _RelatedObjects.Item(k).GetType.Name
                Case "SwitchCards"
                    m_objSwitches = _RelatedObjects.Item(k)
                Case "MainScreen"
                    m_objMainScreen = _RelatedObjects.Item(k)
                Case "RelayLayout"
                    m_objRelay_layout = _RelatedObjects.Item(k)
            End Select
        Next k


    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean


        ' Reads run in the order main screen, switches, layout. The first failure returns False,
        ' and the remaining objects are not read.
        If Not m_objMainScreen.ReadData(Primary, offset) Then Return False

        If Not m_objSwitches.ReadData(Primary, offset) Then Return False

        If Not m_objRelay_layout.ReadData(Primary, offset) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Both labels share one visibility. For role 0 relays on OLIFTING or SLIDER cards they become
    ''' visible with empty text.
    ''' </summary>
    Public Sub SetRelayLabels(ByVal relay_num As Integer, ByVal card_num As Integer, ByRef Lowerlbl As Label, ByRef Upperlbl As Label)
        Upperlbl.Visible = ShowRelayLabels(relay_num, card_num)
        Lowerlbl.Visible = ShowRelayLabels(relay_num, card_num)
        Upperlbl.Text = RelayUpperLabel(relay_num)
        Lowerlbl.Text = RelayLowerLabel(relay_num)

    End Sub

    ''' <summary>
    ''' Results come back through the three ByRef strings.
    ''' </summary>
    Public Sub SetCardLabels(ByVal card_num As Integer, ByRef Upperlbl As String,
                                        ByRef MiddleLabel As String, ByRef Lowerlbl As String)
        Upperlbl = CardLabelUpper(card_num)
        MiddleLabel = CardLabelMiddle(card_num)
        Lowerlbl = CardLabelLower(card_num)
    End Sub
    ''' <summary>
    ''' This overload reads nothing and returns True.
    ''' </summary>
    Public Overrides Function ReadData(Primary As Byte, bytes_to_read As UShort, offset As UShort) As Boolean
        Return True

    End Function
    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' The order here differs from ReadData: switches, layout, then main screen.
        m_objSwitches.CopyData(data_direction)
        m_objRelay_layout.CopyData(data_direction)
        m_objMainScreen.CopyData(data_direction)

    End Sub


    ''' <summary>
    ''' There is no grid content to lay out, and the grid overrides below are empty.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        'm_intTotalRows & m_intTotalCols has to be set before Grid Display is set

    End Sub


    'This function coordinate the convertion between the structure to the datatable
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    'This function coordinate the convertion between the datatable to the structure
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub


End Class
