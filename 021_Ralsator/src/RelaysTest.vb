' Combines four related tables, the main screen outputs, the switch card types, the relay layout
' and the system relay layout, into one view used to draw relay cards with their images, lights
' and labels. InitializeTable picks the four tables out of the related objects by type name.
' ReadData reads them and CopyData copies them in the same fixed order. The read-only properties
' then combine their contents per relay or per card. The properties, ReadData and CopyData all
' rely on InitializeTable having set the four fields first.
Imports DalnoMex
Imports SolnoLio

Public Class RelaysTest
    Inherits cPlatinumTable

    Private _SwitchCards As SwitchCards
    Private _MainScreen As MainScreen
    Private _RelayLayout As RelayLayout
    Private _Sys_RelayLayout As Sys_RelayLayout

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Default property, so an instance can be indexed directly; it scans the first GetNumOfRelays
    ''' entries of the system relay layout and returns True when index is among them, and False
    ''' otherwise, including when that count is zero.
    ''' </summary>
    Default ReadOnly Property IsNormallyClosed(ByVal index As Integer) As Boolean
        Get
            Dim i As Integer, num_of_relays As Integer

            num_of_relays = _Sys_RelayLayout.GetNumOfRelays

            For i = 0 To num_of_relays - 1
                If index = _Sys_RelayLayout(i) Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ReadOnly Property SwitchCardType(ByVal index As Integer) As RelayCardType
        Get
            Return _SwitchCards(index)
        End Get
    End Property

    ReadOnly Property RelayName(ByVal index As Integer) As String
        Get
            ' Slots marked Relays.NONE give an empty name instead of a language lookup.
            If _RelayLayout(index) = Relays.NONE Then
                Return ""
            Else
                Return GetRelayLanguageString(_RelayLayout(index))
            End If
        End Get
    End Property

    'Copy of GetRelayImageIndex function in package-> Package.UpdateSymbol
    ReadOnly Property RelayImage(ByVal index As Integer, ByVal card_num As Integer) As Integer
        Get
            Dim image_index As Integer
            ' The card type decides how a status maps to an image: RELAY_CARD_I and VALVE_CARD
            ' show manual closed as 1 and manual open as 2, RELAY_CARD_III and DAMPER_CARD swap
            ' those two, and automatic closed states are 3. Card types not listed leave the image
            ' at 0.
            Select Case _SwitchCards(card_num)
                Case DalnoMex.RelayCardType.RELAY_CARD_I, DalnoMex.RelayCardType.VALVE_CARD
                    Select Case _MainScreen.Output(index)
                        Case DalnoMex.RelayStatus.ManualClosed
                            image_index = 1
                        Case DalnoMex.RelayStatus.AutoClosed, DalnoMex.RelayStatus.ManualAutoClosed
                            image_index = 3
                        Case DalnoMex.RelayStatus.ManualOpen
                            image_index = 2
                        Case Else
                            image_index = 0
                    End Select
                Case DalnoMex.RelayCardType.RELAY_CARD_III, DalnoMex.RelayCardType.DAMPER_CARD
                    Select Case _MainScreen.Output(index)
                        Case DalnoMex.RelayStatus.ManualClosed
                            image_index = 2
                        Case DalnoMex.RelayStatus.AutoClosed, DalnoMex.RelayStatus.ManualAutoClosed
                            image_index = 3
                        Case DalnoMex.RelayStatus.ManualOpen
                            image_index = 1
                        Case Else
                            image_index = 0
                    End Select
                Case DalnoMex.RelayCardType.RELAY_CARD_II
                    ' On RELAY_CARD_II the position within each group of five relays picks the
                    ' mapping; index 7 gives 7 Mod 5 = 2, so a ManualClosed output shows image 1.
                    Select Case index Mod 5
                        Case 0, 2
                            Select Case _MainScreen.Output(index)
                                Case DalnoMex.RelayStatus.ManualClosed
                                    image_index = 1
                                Case DalnoMex.RelayStatus.AutoClosed, DalnoMex.RelayStatus.ManualAutoClosed
                                    image_index = 3
                                Case Else
                                    image_index = 0
                            End Select
                        Case 1, 3
                            ' Statuses other than the four listed here leave image_index at its
                            ' initial 0.
                            Select Case _MainScreen.Output(index)
                                Case DalnoMex.RelayStatus.ManualOpen, DalnoMex.RelayStatus.AutoOpen
                                    image_index = 0
                                Case DalnoMex.RelayStatus.AutoClosed, DalnoMex.RelayStatus.ManualAutoClosed
                                    image_index = 2
                            End Select
                        Case 4
                            Select Case _MainScreen.Output(index)
                                Case DalnoMex.RelayStatus.AutoClosed, DalnoMex.RelayStatus.ManualAutoClosed
                                    image_index = 3
                                Case DalnoMex.RelayStatus.ManualOpen
                                    image_index = 2
                                Case DalnoMex.RelayStatus.ManualClosed
                                    image_index = 1
                                Case Else
                                    image_index = 0
                            End Select
                    End Select
            End Select
            Return image_index
        End Get
    End Property

    'update light on of relays if they change system status
    ReadOnly Property RelayLight(ByVal index As Integer) As Byte
        Get

            ' Only the two manual closed states light the relay.
            Select Case _MainScreen.Output(index)
                Case DalnoMex.RelayStatus.ManualClosed, DalnoMex.RelayStatus.ManualAutoClosed
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property ShowRelayLabels(ByVal relay_num As Integer, ByVal card_num As Integer) As Boolean
        Get
            Dim card_type As RelayCardType

            card_type = SwitchCardType(card_num)

            ' relay_num Mod 5 is in 0 to 4 for any non-negative relay_num, so labels show for
            ' every such relay on a RELAY_CARD_III card; VB's Mod keeps the dividend's sign, so a
            ' negative relay_num gives False.
            If card_type = RelayCardType.RELAY_CARD_III Then
                Select Case relay_num Mod 5
                    Case 0 To 4
                        Return True
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If

        End Get
    End Property

    ReadOnly Property RelayUpperLabel(ByVal relay_num As Integer) As String
        Get
            ' Positions 1 and 3 in each group of five carry Manual and Auto labels, positions 2
            ' and 4 carry Close and Open, and position 0 has none; RelayLowerLabel follows the
            ' same grouping.
            Select Case relay_num Mod 5
                Case 1, 3
                    Return "Manual"
                Case 2, 4
                    Return "Close"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property RelayLowerLabel(ByVal relay_num As Integer) As String
        Get
            Select Case relay_num Mod 5
                Case 1, 3
                    Return "Auto"
                Case 2, 4
                    Return "Open"
                Case Else
                    Return ""
            End Select
        End Get
    End Property


    ReadOnly Property CardLabelUpper(ByVal card_num As Integer) As String
        Get
            Select Case SwitchCardType(card_num)
                Case RelayCardType.VALVE_CARD, RelayCardType.DAMPER_CARD
                    Return "Off"
                Case RelayCardType.RELAY_CARD_I, RelayCardType.RELAY_CARD_III
                    Return "On"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property CardLabelMiddle(ByVal card_num As Integer) As String
        Get
            Select Case SwitchCardType(card_num)
                Case RelayCardType.DAMPER_CARD, RelayCardType.VALVE_CARD
                    Return "On"
                Case RelayCardType.RELAY_CARD_I, RelayCardType.RELAY_CARD_III
                    Return "Off"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property CardLabelLower(ByVal card_num As Integer) As String
        Get
            ' Only valve and damper cards are matched; for any other type the property returns
            ' Nothing rather than an empty string.
            Select Case SwitchCardType(card_num)
                Case RelayCardType.VALVE_CARD
                    Return ""
                Case RelayCardType.DAMPER_CARD
                    Return "Auto"
            End Select
        End Get
    End Property

    ReadOnly Property GetSwitches() As SwitchCards
        Get
            Return _SwitchCards
        End Get
    End Property

    ReadOnly Property GetRelayLayout() As RelayLayout
        Get
            Return _RelayLayout
        End Get
    End Property


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                       Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        'populate objects
        For i = 0 To _RelatedObjects.Count - 1
            ' Objects are matched by the simple name of their runtime type; unmatched objects are
            ' ignored, and a later object of the same type replaces an earlier one.
            Select Case _RelatedObjects(i).GetType.Name
                Case "SwitchCards"
                    _SwitchCards = _RelatedObjects(i)
                Case "MainScreen"
                    _MainScreen = _RelatedObjects(i)
                Case "RelayLayout"
                    _RelayLayout = _RelatedObjects(i)
                Case "Sys_RelayLayout"
                    _Sys_RelayLayout = _RelatedObjects(i)


            End Select
        Next

    End Sub

    Public Overrides Function ReadRelatedTables() As Boolean
        ' Returns True whatever the base read reports.
        MyBase.ReadRelatedTables(True)
        Return True
    End Function

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        'read related tables
        If Not _MainScreen.ReadData(Primary, offset) Then Return False
        If Not _SwitchCards.ReadData(Primary, offset) Then Return False
        If Not _RelayLayout.ReadData(Primary, offset) Then Return False
        If Not _Sys_RelayLayout.ReadData(Primary, offset) Then Return False

        Return True
    End Function

    Public Sub SetRelayLabels(ByVal relay_num As Integer, ByVal card_num As Integer, ByRef Lowerlbl As Label, ByRef Upperlbl As Label)
        ' Both labels share one visibility, so they are shown or hidden together.
        Upperlbl.Visible = ShowRelayLabels(relay_num, card_num)
        Lowerlbl.Visible = ShowRelayLabels(relay_num, card_num)
        Upperlbl.Text = RelayUpperLabel(relay_num)
        Lowerlbl.Text = RelayLowerLabel(relay_num)

    End Sub

    ''' <summary>
    ''' Results are returned through the ByRef string arguments.
    ''' </summary>
    Public Sub SetCardLabels(ByVal card_num As Integer, ByRef Upperlbl As String, ByRef MiddleLabel As String, ByRef Lowerlbl As String)
        Upperlbl = CardLabelUpper(card_num)
        MiddleLabel = CardLabelMiddle(card_num)
        Lowerlbl = CardLabelLower(card_num)
    End Sub

    ''' <summary>
    ''' This overload reads nothing and always reports success.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal bytes_to_read As UShort, ByVal offset As UShort) As Boolean
        Return True
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Copies in the same order as ReadData.
        _MainScreen.CopyData(data_direction)
        _SwitchCards.CopyData(data_direction)
        _RelayLayout.CopyData(data_direction)
        _Sys_RelayLayout.CopyData(data_direction)

    End Sub

End Class
