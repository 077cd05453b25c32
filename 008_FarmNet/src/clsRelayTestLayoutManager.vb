' Builds and maintains a scrollable WinForms panel with one test container per relay channel, laid
' out in a grid. The grid's column count, row count, offsets, spacing and resolution come from a
' layout configuration kept as XML. The nested configuration class starts from built-in defaults,
' overlays any values found in its file, and records whether a later change needs the grid
' rebuilt. The outer constructor loads that configuration, keeps the card lists and calls
' CreateLayout. CreateLayout walks the cards, creating each relay's control and computing the
' point for the next one, then sizes the panel. Save pushes new layout values into the
' configuration, writes the file and rebuilds the grid when something changed.
Imports System.IO
Imports System.Xml.Serialization
Imports DalnoMex
Imports DalnoMex.Utilities
Public Class clsRelayTestLayoutManager

    ''' <summary>
    ''' Holds the grid layout settings and reads and writes them as XML; only the public fields
    ''' FormLayout and m_boolReArrangeLayout are serialized, because XmlSerializer skips private
    ''' fields.
    ''' </summary>
    Public Class RelaysTestLayoutConfig

        Private m_objConfigFolder As DirectoryInfo

        ''' <summary>
        ''' Joined directly to the folder's full name, so the folder string must end with a path
        ''' separator for the file to land inside that folder.
        ''' </summary>
        Private m_strConfigFileName As String = "RelaysTestLayoutConfig.config"

        Public FormLayout As RelayTestFormLayout
        ''' <summary>
        ''' Set to True by Copy(RelayTestFormLayout) when any field differs; nothing in this class
        ''' sets it back to False after construction, so once set it stays True.
        ''' </summary>
        Public m_boolReArrangeLayout As Boolean
        Public Sub New(ConfigFolder As String)
            m_objConfigFolder = New DirectoryInfo(ConfigFolder)

            ' The defaults are written before LoadConfig runs, so any value missing from the file
            ' or refused by Copy stays at these numbers (4 rows by 10 columns).
            FormLayout.NumberOfRelaysRowSToDisplay = 4
            FormLayout.NumberOfRelaysColumnsToDisplay = 10

            FormLayout.ResolutionDisplay = ResolutionDisplay._1280_768
            FormLayout.FirstColumn_X_Offset = 10
            FormLayout.FirstRow_Y_Offset = 20
            FormLayout.SpaceBetweenColumns = 0
            FormLayout.SpaceBetweenRows = 15
            LoadConfig()
            ' Cleared after loading, so values read from the file never count as a change that
            ' needs a rebuild.
            m_boolReArrangeLayout = False
        End Sub

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create the object it
        ''' deserializes; this one does not call LoadConfig, so deserializing never reads the file
        ''' again.
        ''' </summary>
        Public Sub New()
            m_boolReArrangeLayout = False
        End Sub

        ''' <summary>
        ''' Takes each layout field from the other configuration only when has_valid_value returns
        ''' True for it, passing the current value as the third argument; fields it refuses keep
        ''' their present values. It never touches the rebuild flag.
        ''' </summary>
        Public Sub Copy(exist_set As RelaysTestLayoutConfig)
            Try
                If (has_valid_value(exist_set.FormLayout.NumberOfRelaysColumnsToDisplay, , FormLayout.NumberOfRelaysColumnsToDisplay)) Then
                    FormLayout.NumberOfRelaysColumnsToDisplay = exist_set.FormLayout.NumberOfRelaysColumnsToDisplay
                End If

                If (has_valid_value(exist_set.FormLayout.NumberOfRelaysRowSToDisplay, , FormLayout.NumberOfRelaysRowSToDisplay)) Then
                    FormLayout.NumberOfRelaysRowSToDisplay = exist_set.FormLayout.NumberOfRelaysRowSToDisplay
                End If

                If (has_valid_value(exist_set.FormLayout.ResolutionDisplay, , FormLayout.ResolutionDisplay)) Then
                    FormLayout.ResolutionDisplay = exist_set.FormLayout.ResolutionDisplay
                End If
                If (has_valid_value(exist_set.FormLayout.FirstColumn_X_Offset, , FormLayout.FirstColumn_X_Offset)) Then
                    FormLayout.FirstColumn_X_Offset = exist_set.FormLayout.FirstColumn_X_Offset
                End If
                If (has_valid_value(exist_set.FormLayout.FirstRow_Y_Offset, , FormLayout.FirstRow_Y_Offset)) Then
                    FormLayout.FirstRow_Y_Offset = exist_set.FormLayout.FirstRow_Y_Offset
                End If
                If (has_valid_value(exist_set.FormLayout.SpaceBetweenColumns, , FormLayout.SpaceBetweenColumns)) Then
                    FormLayout.SpaceBetweenColumns = exist_set.FormLayout.SpaceBetweenColumns
                End If
                If (has_valid_value(exist_set.FormLayout.SpaceBetweenRows, , FormLayout.SpaceBetweenRows)) Then
                    FormLayout.SpaceBetweenRows = exist_set.FormLayout.SpaceBetweenRows

                End If
            Catch ex As Exception
                ' Any exception stops the copy part way, so fields before the failing one are
                ' already taken and later ones keep their values.
                WriteErrorToFile("clsXML", "RelayDisplaySetting - copy_exit_set", 0, 0, ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' First compares every field with the incoming layout and raises the rebuild flag on any
        ''' difference, then copies all fields without checks. The comparison must come before the
        ''' copy, because afterwards the values would always match.
        ''' </summary>
        Public Sub Copy(exist_set As RelayTestFormLayout)
            Try
                If FormLayout.NumberOfRelaysColumnsToDisplay <> exist_set.NumberOfRelaysColumnsToDisplay Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.NumberOfRelaysColumnsToDisplay <> exist_set.NumberOfRelaysColumnsToDisplay Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.NumberOfRelaysRowSToDisplay <> exist_set.NumberOfRelaysRowSToDisplay Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.ResolutionDisplay <> exist_set.ResolutionDisplay Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.FirstColumn_X_Offset <> exist_set.FirstColumn_X_Offset Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.FirstRow_Y_Offset <> exist_set.FirstRow_Y_Offset Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.SpaceBetweenColumns <> exist_set.SpaceBetweenColumns Then
                    m_boolReArrangeLayout = True
                End If
                If FormLayout.SpaceBetweenRows <> exist_set.SpaceBetweenRows Then
                    m_boolReArrangeLayout = True
                End If
                ' Every field is overwritten unconditionally, unlike the other Copy overload.
                FormLayout.NumberOfRelaysColumnsToDisplay = exist_set.NumberOfRelaysColumnsToDisplay
                FormLayout.NumberOfRelaysRowSToDisplay = exist_set.NumberOfRelaysRowSToDisplay
                FormLayout.ResolutionDisplay = exist_set.ResolutionDisplay
                FormLayout.FirstColumn_X_Offset = exist_set.FirstColumn_X_Offset
                FormLayout.FirstRow_Y_Offset = exist_set.FirstRow_Y_Offset
                FormLayout.SpaceBetweenColumns = exist_set.SpaceBetweenColumns
                FormLayout.SpaceBetweenRows = exist_set.SpaceBetweenRows
            Catch ex As Exception
                WriteErrorToFile("clsXML", "RelayDisplaySetting - copy_exit_set", 0, 0, ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Any exception is logged and not rethrown, so the caller gets no sign that writing failed.
        ''' </summary>
        Friend Sub Save()
            Try
                ' The serializer is built for the runtime type, so the whole object, including the
                ' rebuild flag, is written.
                Dim x As New XmlSerializer(Me.GetType)

                ' StreamWriter creates or overwrites the file; the Using block closes it even when
                ' Serialize throws.
                Using writer As New StreamWriter(m_objConfigFolder.FullName & m_strConfigFileName)
                    x.Serialize(writer, Me)
                End Using
            Catch ex As Exception
                WriteErrorToFile("clsXML", "RelayDisplaySetting - Save", 0, 0, ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Any missing file or failure leaves the defaults set by the constructor in place; the
        ''' function never sets a return value, so callers cannot tell whether the file was used.
        ''' </summary>
        Private Function LoadConfig() As Boolean
            Try
                If File.Exists(m_objConfigFolder.FullName & m_strConfigFileName) Then
                    Dim x As New XmlSerializer(Me.GetType)

                    ' FileMode.Open fails if the file was removed after the Exists check; the
                    ' empty Catch then keeps the defaults.
                    Using reader As New FileStream(m_objConfigFolder.FullName & m_strConfigFileName, FileMode.Open)
                        ' Deserialize runs the parameterless constructor, so MyData has no folder
                        ' and does not load anything itself.
                        Dim MyData As RelaysTestLayoutConfig = x.Deserialize(reader)
                        ' Goes through the validating Copy, so the saved rebuild flag in the file
                        ' is ignored.
                        Copy(MyData)
                    End Using
                Else
                End If
            Catch ex As Exception

            End Try
        End Function

    End Class

    Private Enum ContainerColumnLocation
        FirstColumn = 0
        LastColumn = 1
        OtherColumn = 2
    End Enum

    Private m_objConfig As RelaysTestLayoutConfig
    Private m_intTotalRelays As Short
    Private m_objRelayContainer As RelayTestContainersPanel
    Private m_objPoint As Point

    Private m_intNextContainerXLocation As Short
    Private m_intNextContainerYLocation As Short

    Private m_objMainPanel As Panel


    Private m_intRelaysContainerRowCounter As Short
    Private m_intRelaysContainerColumnCounter As Short

    Private m_intEmergencyLblXLocation As Short
    Private m_intEmergencyLblYLocation As Short

    ''' <summary>
    ''' Pixels added to the panel width to leave room for the vertical scroll bar.
    ''' </summary>
    Private m_intScrollWidth As Byte = 15

    Private m_intRelaysCounter As Short
    ''' <summary>
    ''' Raised at the start of each Emergency card and cleared by AddEmergencyLabel, so each
    ''' Emergency card gets at most one label.
    ''' </summary>
    Private m_boolShowEmergency As Boolean = False

    ''' <summary>
    ''' These four lists are indexed in parallel by card position; each must have at least as many
    ''' entries as the slots list, which drives the loops in CreateLayout.
    ''' </summary>
    Private m_listObjInstalledRelaysCard As List(Of RelayCardType)
    Private m_listIntInstalledRelaysCardSlots As List(Of Byte)
    Private m_listIntFirstAbsChannelsPerRelayCard As List(Of Integer)
    Private m_listIntTotalChannelsPerRelayCard As List(Of Byte)

    Private m_objSwitchImageList As ImageList
    Private m_objOnOffImageList As ImageList

    Private m_intControllerID As Byte

    Private TotalExtention As Byte

    Private m_Configurator As Object
    Private m_Version As Integer

    ''' <summary>
    ''' Threshold for the version-20 numbering rule in CreateLayout: when the remaining relay count
    ''' after ChannelNO is below this, the card is numbered from ChannelNO.
    ''' </summary>
    Private Const ConstControlRelay As Integer = 50

    ''' <summary>
    ''' Setting a different panel does not rebuild it; the next CreateLayout disposes whatever that
    ''' panel contains.
    ''' </summary>
    Public Property RelaysContainerPanel As Panel
        Get
            Return m_objMainPanel
        End Get
        Set(ByVal value As Panel)
            m_objMainPanel = value
        End Set
    End Property

    Public Property FormLayout As RelayTestFormLayout
        Get
            Return m_objConfig.FormLayout
        End Get
        Set(ByVal value As RelayTestFormLayout)
            ' Only records the new values and the rebuild flag; nothing is written to disk or
            ' redrawn until Save(RelayTestFormLayout) runs.
            m_objConfig.Copy(value)
        End Set
    End Property
    ''' <summary>
    ''' Creates no configuration and no panel, so FormLayout and Save need the full constructor.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ConfigFolder As String, InstalledRelaysCard As List(Of RelayCardType), InstalledRelaysCardSlots As List(Of Byte), TotalChannelsPerRelayCard As List(Of Byte),
                   FirstAbsChannelsPerRelayCard As List(Of Integer), SwitchImageList As ImageList, OnOffImageList As ImageList, ControllerID As Byte, Config As Object, Ver As Integer)
        ' The configuration is loaded first because CreateLayout reads its offsets, column count
        ' and resolution.
        m_objConfig = New RelaysTestLayoutConfig(ConfigFolder)

        ' Total channel count across all cards; for example cards with 8, 8 and 16 channels give
        ' 32.
        m_intTotalRelays = TotalChannelsPerRelayCard.Sum(Function(x) _
                        x)

        m_objMainPanel = New Panel()
        m_objMainPanel.Name = "House_" & ControllerID.ToString & "_RelayTestPanel"
        m_objMainPanel.Visible = True

        m_objMainPanel.AutoScroll = True

        ' The caller's lists are kept by reference, so any later changes to them appear in the
        ' next rebuild.
        m_listObjInstalledRelaysCard = InstalledRelaysCard
        m_listIntInstalledRelaysCardSlots = InstalledRelaysCardSlots
        m_listIntTotalChannelsPerRelayCard = TotalChannelsPerRelayCard
        m_listIntFirstAbsChannelsPerRelayCard = FirstAbsChannelsPerRelayCard
        m_Configurator = Config
        m_objSwitchImageList = SwitchImageList
        m_objOnOffImageList = OnOffImageList
        m_intControllerID = ControllerID
        m_Version = Ver
        CreateLayout()

    End Sub
    ''' <summary>
    ''' Places containers left to right from the configured offsets. Each relay's control is created
    ''' at m_objPoint, which the previous SetNextContainerPosition computed; the point for the
    ''' following relay is then worked out before the control is added to the panel.
    ''' </summary>
    Private Sub CreateLayout()
        m_intNextContainerXLocation = m_objConfig.FormLayout.FirstColumn_X_Offset
        m_intNextContainerYLocation = m_objConfig.FormLayout.FirstRow_Y_Offset
        ' Disposing and clearing first lets Save rebuild the whole grid on the same panel.
        For i As Integer = m_objMainPanel.Controls.Count - 1 To 0 Step -1
            ' Disposing a child removes it from the Controls collection, so walking backwards
            ' keeps the remaining indices valid.
            m_objMainPanel.Controls(i).Dispose()
        Next
        m_objMainPanel.Controls.Clear()
        m_objPoint = New Point(m_intNextContainerXLocation, m_intNextContainerYLocation)

        ' Rcount is the card index shared by all the parallel lists; the values of the slot list
        ' itself are not used.
        m_intRelaysCounter = 0
        Dim Rcount As Integer = 0
        Dim Chan As Byte = 0

        Select Case m_Version

            ' Relays of a card are numbered from its first absolute channel through first + total
            ' - 1; for example first 11 and total 10 give relays 11 to 20.
            Case 0 To 19

                ' The slot list only sets how many cards are visited.
                For Each ContainerNumber As Short In m_listIntInstalledRelaysCardSlots
                    If m_listObjInstalledRelaysCard(Rcount) = RelayCardType.Emergency Then
                        m_boolShowEmergency = True
                    End If
                    For relayNumber As Short = CShort(m_listIntFirstAbsChannelsPerRelayCard(Rcount)) To (m_listIntFirstAbsChannelsPerRelayCard(Rcount) + m_listIntTotalChannelsPerRelayCard(Rcount) - 1)
                        CreateRelayContainer(m_listObjInstalledRelaysCard(Rcount), relayNumber, m_objSwitchImageList, m_objOnOffImageList)
                        SetNextContainerPosition(relayNumber)
                        m_objMainPanel.Controls.Add(m_objRelayContainer)
                    Next
                    Rcount += 1

                Next

            ' Index and Rcount start at 0 and advance together, so both point at the same card.
            Case 20

                Dim Index As Int16 = 0
                Dim ChannelNO As Int16 = 0
                Dim MROHTotalNumber As Int16 = 0


                For Each ContainerNumber As Short In m_listIntInstalledRelaysCardSlots

                    If m_listObjInstalledRelaysCard(Rcount) = RelayCardType.Emergency Then
                        m_boolShowEmergency = True
                    End If

                    ' CByte throws OverflowException if the card's first absolute channel is above
                    ' 255, and nothing in CreateLayout catches it.
                    Chan = CByte(m_listIntFirstAbsChannelsPerRelayCard(Index))
                    ' A late-bound call on the configurator object; a result of 0 keeps the normal
                    ' numbering.
                    Dim ChannelByNumber As Byte = CByte(m_Configurator.CardBoxByChannel(DalnoMex.CARD_KIND.MULTI_RELAY, Chan))


                    If ChannelByNumber = 0 Then


                        For relayNumber As Short = CShort(m_listIntFirstAbsChannelsPerRelayCard(Rcount)) To (m_listIntFirstAbsChannelsPerRelayCard(Rcount) + m_listIntTotalChannelsPerRelayCard(Rcount) - 1)
                            CreateRelayContainer(m_listObjInstalledRelaysCard(Rcount), relayNumber, m_objSwitchImageList, m_objOnOffImageList)

                            SetNextContainerPosition(relayNumber)
                            m_objMainPanel.Controls.Add(m_objRelayContainer)

                        Next

                    Else
                        ' Uses the channel count the configurator reports for this card, not the
                        ' list passed in; for example Index 2 with 8 channels gives 2 * 8 + 1 =
                        ' 17.
                        ChannelNO = Index * m_Configurator.TotalChannelsPerRelayCard(Index) + 1

                        ' With TotalRelays 60 and ChannelNO 17, 60 - 17 = 43 is below 50, so this
                        ' card's relays are numbered 17, 18, … instead of from its absolute first
                        ' channel.
                        If (m_Configurator.TotalRelays - ChannelNO) < ConstControlRelay Then
                            ' The loop variable only counts the card's channels; MROHTotalNumber
                            ' supplies the number each container shows and the wrap position.
                            MROHTotalNumber = ChannelNO
                            For relayNumber As Short = CShort(m_listIntFirstAbsChannelsPerRelayCard(Rcount)) To (m_listIntFirstAbsChannelsPerRelayCard(Rcount) + m_listIntTotalChannelsPerRelayCard(Rcount) - 1)

                                CreateRelayContainer(m_listObjInstalledRelaysCard(Rcount), MROHTotalNumber, m_objSwitchImageList, m_objOnOffImageList)
                                SetNextContainerPosition(MROHTotalNumber)
                                m_objMainPanel.Controls.Add(m_objRelayContainer)
                                MROHTotalNumber = MROHTotalNumber + 1

                            Next

                        Else


                            For relayNumber As Short = CShort(m_listIntFirstAbsChannelsPerRelayCard(Rcount)) To (m_listIntFirstAbsChannelsPerRelayCard(Rcount) + m_listIntTotalChannelsPerRelayCard(Rcount) - 1)
                                CreateRelayContainer(m_listObjInstalledRelaysCard(Rcount), relayNumber, m_objSwitchImageList, m_objOnOffImageList)
                                SetNextContainerPosition(relayNumber)
                                m_objMainPanel.Controls.Add(m_objRelayContainer)

                            Next

                        End If

                    End If


                    Index += 1
                    Rcount += 1

                Next


            ' Same numbering as versions 0 to 19.
            Case Else

                'Protection for Unknown Version 
                For Each ContainerNumber As Short In m_listIntInstalledRelaysCardSlots
                    If m_listObjInstalledRelaysCard(Rcount) = RelayCardType.Emergency Then
                        m_boolShowEmergency = True
                    End If
                    For relayNumber As Short = CShort(m_listIntFirstAbsChannelsPerRelayCard(Rcount)) To (m_listIntFirstAbsChannelsPerRelayCard(Rcount) + m_listIntTotalChannelsPerRelayCard(Rcount) - 1)
                        CreateRelayContainer(m_listObjInstalledRelaysCard(Rcount), relayNumber, m_objSwitchImageList, m_objOnOffImageList)
                        SetNextContainerPosition(relayNumber)
                        m_objMainPanel.Controls.Add(m_objRelayContainer)
                    Next
                    Rcount += 1

                Next

        End Select

        ' Sized from the last container built, so all containers are assumed to share its width
        ' and height.
        SetPanelLayout(m_intControllerID)
        ' Runs only when at least one container was created; SetPanelLayout returns early in the
        ' same case.
        If m_objRelayContainer IsNot Nothing Then
            Dim bottomMarginLabel As New Label
            bottomMarginLabel.Height = 15
            ' Placed just below the last control added so AutoScroll keeps a 15-pixel margin under
            ' the bottom row.
            bottomMarginLabel.Location = New Point(10, m_objMainPanel.Controls.Item(m_objMainPanel.Controls.Count - 1).Location.Y + m_objMainPanel.Controls.Item(m_objMainPanel.Controls.Count - 1).Height)
            m_objMainPanel.Controls.Add(bottomMarginLabel)
        End If

    End Sub

    Private Sub SetPanelLayout(ControllerID As Byte)
        If m_objRelayContainer Is Nothing Then
            Return
        End If
        ' For example 10 columns of 100-pixel containers with a 10-pixel X offset give 10 * 100 +
        ' 10 * 2 + 15 = 1035.
        Dim PanelWidth As Short = (m_objConfig.FormLayout.NumberOfRelaysColumnsToDisplay * m_objRelayContainer.Width) + m_objConfig.FormLayout.FirstColumn_X_Offset * 2 + m_intScrollWidth
        ' Rows plus one gaps are counted, one above each row and one below the last; 4 rows of 60
        ' pixels with 15-pixel gaps give 240 + 5 * 15 = 315.
        Dim PanelHeight As Short = (m_objConfig.FormLayout.NumberOfRelaysRowSToDisplay * m_objRelayContainer.Height) + (1 + m_objConfig.FormLayout.NumberOfRelaysRowSToDisplay) * m_objConfig.FormLayout.SpaceBetweenRows

        m_objMainPanel.AutoScroll = True

        m_objMainPanel.BackColor = Color.Navy
        ' Leaves 24 pixels at the top of the parent free.
        m_objMainPanel.Location = New Point(0, 24)
        m_objMainPanel.Name = "House_" & ControllerID.ToString & "_RelayTestPanel"
        m_objMainPanel.Size = New Size(PanelWidth, PanelHeight)
        m_objMainPanel.Visible = True
    End Sub

    ''' <summary>
    ''' Moves right by the last container's width plus the column gap, and wraps to a new row after
    ''' a relay whose number is a multiple of the column count. The wrap follows the relay number,
    ''' not how many containers have been placed.
    ''' </summary>
    Private Sub SetNextContainerPosition(relayNumber As Short)
        Try
            m_intNextContainerXLocation = CShort(m_objRelayContainer.Width + m_objRelayContainer.Location.X + m_objConfig.FormLayout.SpaceBetweenColumns)
            ' With 10 columns, after relay 10 the next container starts at the first column one
            ' row lower.
            If (relayNumber Mod m_objConfig.FormLayout.NumberOfRelaysColumnsToDisplay) = 0 Then
                m_intNextContainerYLocation = CShort(m_objRelayContainer.Location.Y + m_objRelayContainer.Height + m_objConfig.FormLayout.SpaceBetweenRows)
                m_intNextContainerXLocation = m_objConfig.FormLayout.FirstColumn_X_Offset
            End If
            m_objPoint = New Point(m_intNextContainerXLocation, m_intNextContainerYLocation)
        Catch ex As Exception
            ' Any failure, including a zero column count in the Mod, leaves m_objPoint unchanged,
            ' so the next container is created at the same point.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Picks the container class from the card type and from the relay's column position, and
    ''' stores the new control in m_objRelayContainer for the caller to place and add.
    ''' </summary>
    Private Sub CreateRelayContainer(RelayCardType As RelayCardType, relayNumber As Short, SwitchImageList As ImageList, OnOffImageList As ImageList)
        Dim relayTmp As RelayTestContainersPanel

        Select Case RelayCardType
            Case RelayCardType.MULTI_RELAY
                ' First-in-row means number Mod columns = 1 and last means Mod = 0; with a single
                ' column Mod is always 0, so every relay uses the last-in-row class.
                If IsFiratContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NOFirstRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, True)
                ElseIf IsLastContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NOLastRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, True)
                Else
                    m_objRelayContainer = New RelayTestContainersPanel(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, True, 0)
                End If


            Case RelayCardType.Emergency
                If IsFiratContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NOFirstRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, , True)
                ElseIf IsLastContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NOLastRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, False, True)
                Else
                    m_objRelayContainer = New RelayTestContainersPanel(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, , 0)
                End If

                ' Anchors the emergency label at the container's vertical middle and one and a
                ' half container widths from its left edge; CShort rounds the halves.
                m_intEmergencyLblYLocation = CShort((m_objRelayContainer.Location.Y + m_objRelayContainer.Height / 2))
                m_intEmergencyLblXLocation = CShort((m_objRelayContainer.Location.X + m_objRelayContainer.Width * 2 - m_objRelayContainer.Width / 2))


                ' Only an even-numbered relay can get the label, and only while the card's flag is
                ' still raised; the label is added before the container itself.
                If (relayNumber Mod 2 = 0 And m_boolShowEmergency = True) Then

                    AddEmergencyLabel()
                End If
            ' These two types use the normally-closed container classes; the types in the next
            ' group use the normally-open ones.
            Case RelayCardType.CH_16, RelayCardType.NORMALY_CLOSE
                If IsFiratContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NCFirstRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, False)
                ElseIf IsLastContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NCLastRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, False)
                Else
                    m_objRelayContainer = New RelayTestContainersPanel(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, , 0)

                End If

            Case RelayCardType.WinchRelay, RelayCardType.NORMALY_OPEN
                If IsFiratContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NOFirstRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList)
                ElseIf IsLastContainerInRow(relayNumber) Then
                    m_objRelayContainer = New NOLastRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList)
                Else
                    m_objRelayContainer = New RelayTestContainersPanel(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList)

                End If
            ' WinchDriver and CardBoxMROH ignore the column position and always use
            ' WinchRelayContainer; the CardBoxMROH one passes an extra True.
            Case RelayCardType.WinchDriver
                m_objRelayContainer = New WinchRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList)
            Case RelayCardType.CardBoxMROH
                m_objRelayContainer = New WinchRelayContainer(m_objConfig.FormLayout.ResolutionDisplay, m_objPoint, relayNumber, "", SwitchImageList, OnOffImageList, True)

            ' No new control is made, so m_objRelayContainer still holds the previous container.
            Case RelayCardType.Unknown

        End Select

    End Sub

    Private Function IsFiratContainerInRow(RelayNumber As Short) As Boolean
        Return ((RelayNumber Mod m_objConfig.FormLayout.NumberOfRelaysColumnsToDisplay) = 1)
    End Function

    Private Function IsLastContainerInRow(RelayNumber As Short) As Boolean
        Return ((RelayNumber Mod m_objConfig.FormLayout.NumberOfRelaysColumnsToDisplay) = 0)
    End Function

    ''' <summary>
    ''' The label sits 16 pixels right of and 7 pixels below the anchor computed in
    ''' CreateRelayContainer.
    ''' </summary>
    Private Sub AddEmergencyLabel()
        Dim MySmallEmerLabel As New SmallEmergencyLabel
        MySmallEmerLabel.Location = New Point(m_intEmergencyLblXLocation + 16, m_intEmergencyLblYLocation + 7)
        m_objMainPanel.Controls.Add(MySmallEmerLabel)
        ' Clearing the flag stops further labels until the next Emergency card raises it again.
        m_boolShowEmergency = False
    End Sub

    ''' <summary>
    ''' The copy must come first so the file gets the new values and the rebuild flag reflects them;
    ''' the grid is rebuilt only when the flag is set, and because the flag is never cleared, every
    ''' later Save also rebuilds.
    ''' </summary>
    Public Sub Save(RelayTestLayoutConfig As RelayTestFormLayout)
        m_objConfig.Copy(RelayTestLayoutConfig)
        m_objConfig.Save()
        If m_objConfig.m_boolReArrangeLayout = True Then
            CreateLayout()
        End If
    End Sub

End Class
