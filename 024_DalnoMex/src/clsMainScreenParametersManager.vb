''' <summary>
''' Holds the ordered list of main-screen parameter definitions, filled either from a comma- or
''' tab-delimited text file or by copying another list, and decides which parameters apply to a
''' given controller type and firmware version by parsing each item's bracketed relevance text.
''' Section marker rows (STATUS_START, SENSORS_START, RELAYS_START, END_PARAMS) split the list into
''' status, sensor and active sections. SetMainScreenRowsDivision counts the shown rows per section
''' while the markers are still in place, then removes them, numbers the grid rows and counts
''' relevant items per type. Relevance checks read the controller type and version kept in fields,
''' which the third constructor, RelevantItems and LoadSpecificTypes set before checking. Lookups
''' share the search fields and m_intItemIndex: one method sets them, FindItem reads them, and
''' callers read the found index right after, so no other search may run in between.
''' </summary>
Public Class clsMainScreenParametersManager

#Region "Private Members"

#Region "Constant Variables"

    ''' <summary>
    ''' Selects which member UpdateItemData and SetMemberDefaultValuesToAllItems change. Key,
    ''' AllLanguageNames and ParameterType have no case in either method, so passing them leaves the
    ''' item as it was.
    ''' </summary>
    Private Enum MainScreenParameterDefinitionStructMembers
        Key
        Name
        AllLanguageNames
        DisplayStatus
        IndexInGrid
        value
        AllwayDisplay
        IsRelevent
        ParameterType
    End Enum

    ''' <summary>
    ''' Names written in the controller part of a relevance string and parsed with Enum.Parse, so
    ''' renaming a member breaks every file row that uses it. Negative members name groups, and ALL
    ''' matches any controller. All other members are compared by number with the current controller
    ''' type, so their numbers must equal the matching controller type values.
    ''' </summary>
    Public Enum RelevencyTypes
        ALL = -1
        ALL_P = -2
        AC = -3
        ALL_PP = -4
        ALL_NEW_PLATINUMS = -5
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS = -6
        ALL_BREEDER_PLATINUMS = -7

        AC2000_PIG = 1
        AC2000_BROILER = 2
        AC2000_BREEDER = 3
        AC2000_HP_BROILER = 8

        AC2000_PLUS_BREEDER = 30
        AC2000_PLUS_BROILER = 31
        AC2000_PLUS_PIG = 32

        PLATINUM_PRO = 20
        PLATINUM_PLUS = 23
        PLATINUM_2_82 = 28
        PLATINUM_PIGS = 46
        SMART = 61

        RFS6 = 5
        RSW2 = 4
        RSC2_BRO = 10
        RSC2_BRE = 11

        ''' <summary>
        ''' The constructors add every value from VIRTUAL_PLATINUM_CONTROLS_START to
        ''' VIRTUAL_PLATINUM_CONTROLS_END inclusive, 1100 through 1121, to the platinum groups, so a
        ''' new platinum variant must sit inside that range to join them.
        ''' </summary>
        VIRTUAL_CONTROLS_TYPES_START = 1000

        VIRTUAL_PLATINUM_CONTROLS_START = 1100
        PLATINUM_PLUS_BROILER_PRECISION = 1101
        PLATINUM_PLUS_BREEDER_PRECISION = 1102
        PLATINUM_PLUS_AC2000_3G_PRECISION = 1103
        PLATINUM_PLUS_PRO_PRECISION = 1104
        PLATINUM_PLUS_PRO_TOUCH_PRECISION = 1105
        PLATINUM_PLUS_PIGS_PRECISION = 1106
        PLATINUM_PLUS_LAYERS_PRECISION = 1107
        PLATINUM_PLUS_BROILER_STANDARD = 1108
        PLATINUM_PLUS_BREEDER_STANDARD = 1109
        PLATINUM_PLUS_AC2000_3G_STANDARD = 1110
        PLATINUM_PLUS_PRO_STANDARD = 1111
        PLATINUM_PLUS_PRO_TOUCH_STANDARD = 1112
        PLATINUM_PLUS_PRO_BREEDER_STANDARD = 1113
        PLATINUM_PLUS_PIGS_STANDARD = 1114
        PLATINUM_PLUS_PRO_LAYER_PRECISION = 1115
        PLATINUM_PLUS_PRO_BREEDER_PRECISION = 1116
        PLATINUM_PLUS_PRO_PIGS_PRECISION = 1117
        PLATINUM_PLUS_LAYERS_STANDARD = 1118
        PLATINUM_PLUS_PRO_LAYERS_STANDARD = 1119
        PLATINUM_PLUS_PRO_PIGS_STANDARD = 1120
        VIRTUAL_PLATINUM_CONTROLS_END = 1121

        ''' <summary>
        ''' No group list is built from this range, so these values match only by their own name or
        ''' through ALL.
        ''' </summary>
        VIRTUAL_RFS6_CONTROLS_START = 1122
        RFS6_SINGLE_LINE = 1123
        RFS6_MULTI_LINE = 1124
        VIRTUAL_RFS6_CONTROLS_END = 1125

        VIRTUAL_CONTROLS_TYPES_END = 1126

    End Enum


    ''' <summary>
    ''' Positions of the major, minor and revision parts, used both in m_intControllerVersion and in
    ''' the split version text in CheckVersion.
    ''' </summary>
    Private Const MAJOR As Integer = 0
    Private Const MINOR As Integer = 1
    Private Const REVISION As Integer = 2
    Private Const SHOW_ITEM As Boolean = True
    Private Const HIDE_ITEM As Boolean = False


#End Region

#Region "Variables"

    ''' <summary>
    ''' Groups checked by ParameterReleventForDisplay. ALL_PP and ALL_PLATINUMS start with these
    ''' base models, and each constructor then appends the 1100–1121 virtual range to them.
    ''' </summary>
    Private ReadOnly ALL_PP As New List(Of RelevencyTypes)(New RelevencyTypes() {RelevencyTypes.PLATINUM_PLUS, RelevencyTypes.PLATINUM_PRO, RelevencyTypes.PLATINUM_PIGS})
    Private ReadOnly ALL_PLATINUMS As New List(Of RelevencyTypes)(New RelevencyTypes() {RelevencyTypes.PLATINUM_PLUS, RelevencyTypes.PLATINUM_PRO, RelevencyTypes.PLATINUM_2_82, RelevencyTypes.PLATINUM_PIGS})
    ''' <summary>
    ''' Membership here makes a controller count as AC. Unlike the other groups, a match here still
    ''' goes on to the version check.
    ''' </summary>
    Private ReadOnly ALL_AC As New LinkedList(Of RelevencyTypes)(New RelevencyTypes() {RelevencyTypes.AC2000_BREEDER, RelevencyTypes.AC2000_BREEDER, RelevencyTypes.AC2000_BROILER, RelevencyTypes.AC2000_HP_BROILER, RelevencyTypes.AC2000_PLUS_BREEDER, RelevencyTypes.AC2000_PIG, RelevencyTypes.AC2000_PLUS_PIG, RelevencyTypes.AC2000_PLUS_BROILER})
    ''' <summary>
    ''' Empty until a constructor fills them. ALL_NEW_PLATINUMS gets all 22 values from 1100 to
    ''' 1121, and the WITHOUT_LAYERS list gets the same minus 1107 and 1115. ALL_BREEDER_PLATINUMS
    ''' gets only the values whose names contain BREEDER.
    ''' </summary>
    Private ReadOnly ALL_NEW_PLATINUMS As New List(Of RelevencyTypes)
    Private ReadOnly ALL_NEW_PLATINUMS_WITHOUT_LAYERS As New List(Of RelevencyTypes)
    Private ReadOnly ALL_BREEDER_PLATINUMS As New List(Of RelevencyTypes)

    ''' <summary>
    ''' Main store, in file or source order. Position matters: the section markers divide it, and
    ''' GetNumberOfItemInRange counts by position.
    ''' </summary>
    Private m_structListMainScreenParamsDef As New List(Of MainScreenParameterExtendDefinition)
    ''' <summary>
    ''' Scratch holder for the item GetItem read last. UpdateItemData and
    ''' SetMemberDefaultValuesToAllItems change it and write it back into the list.
    ''' </summary>
    Private m_structItem As MainScreenParameterExtendDefinition
    ''' <summary>
    ''' Names in the load language, appended by LoadMainScreenListFromFile in load order.
    ''' SetLanguage, CopyData and item removal don't change it, so after those calls it may no
    ''' longer match the items' Name values.
    ''' </summary>
    Private m_strListMainScreenParamsNames As New List(Of String)
    ''' <summary>
    ''' Names that SetDisplayStatus sets back to displayed after applying a parameter list.
    ''' </summary>
    Private m_strListAllwaysDisplayParamsNames As New List(Of String)
    ''' <summary>
    ''' Rebuilt only by UpdateItemsGridIndex and holds the keys of items that are both displayed and
    ''' relevant, in grid order. Later display or relevance edits don't show here until that method
    ''' runs again.
    ''' </summary>
    Private m_enumListDisplayedItemsKeys As New List(Of MainScreenParametersKeys)
    ''' <summary>
    ''' Keys of relevant items, displayed or not, rebuilt in the same pass.
    ''' </summary>
    Private m_enumListRelevantItemsKeys As New List(Of MainScreenParametersKeys)

    ''' <summary>
    ''' Search criteria read by FindItem. The mode string, Key or Name, picks which of the two
    ''' values is compared.
    ''' </summary>
    Private m_strItemToSearch As MainScreenParametersKeys
    Private m_strNameToSearch As String
    Private m_strSearchItemBy As String
    ''' <summary>
    ''' Shared position. ItemExist and the GetItem... searches store the found index here, and
    ''' callers read it right after. The bulk loops in SetAllParametersDisplayStatusToDisplay,
    ''' ResetAllParametersValues and SetLanguage use it as their loop variable so that GetItem picks
    ''' the current item.
    ''' </summary>
    Private m_intItemIndex As Integer

    Private m_intItemIndexInGrid As Integer
    ''' <summary>
    ''' Controller that relevance checks are made for. RelevantItems, LoadSpecificTypes and the
    ''' third constructor overwrite it.
    ''' </summary>
    Private m_enumControllerType As ControllerType

    ''' <summary>
    ''' Version of that controller as major, minor and revision. RelevantItems and LoadSpecificTypes
    ''' always store three entries, while the third constructor copies whatever array it is given,
    ''' and CheckVersion may read all three.
    ''' </summary>
    Private m_intControllerVersion As New List(Of Integer)
    ''' <summary>
    ''' Displayed and relevant rows per section, set by SetMainScreenRowsDivision. They stay zero
    ''' until it runs.
    ''' </summary>
    Private m_intNOFStatusLinesInMainScreenGrid As Integer
    Private m_intNOFSensorsLinesInMainScreenGrid As Integer
    Private m_intNOFActiveLinesInMainScreenGrid As Integer


    ''' <summary>
    ''' Relevant items per ParameterType, set by UpdateParametersTypeCounters.
    ''' </summary>
    Private m_intTotalStatusParameters As Integer
    Private m_intTotalSensorsParameters As Integer
    Private m_intTotalActivesParameters As Integer

    ''' <summary>
    ''' Only UpdateItemData and SetMemberDefaultValuesToAllItems take this lock. The searches,
    ''' removals and loads outside them run without it.
    ''' </summary>
    Private ReadOnly m_objSyncLock As Object = New Object
#End Region

#End Region

#Region "Properties"

#Region "Shared Properties"

#End Region
    ''' <summary>
    ''' Recounts from zero on every call and looks only at items whose IsRelevent is set, so it
    ''' belongs after relevance is final. Type comes from the section marker that preceded the row
    ''' at load time. A marker row still in the list carries the type of the section it opens and,
    ''' if relevant, is counted there.
    ''' </summary>
    Private Sub UpdateParametersTypeCounters()
        m_intTotalActivesParameters = 0
        m_intTotalSensorsParameters = 0
        m_intTotalStatusParameters = 0
        For cnt As Integer = 0 To m_structListMainScreenParamsDef.Count - 1
            If m_structListMainScreenParamsDef(cnt).IsRelevent Then
                Select Case m_structListMainScreenParamsDef(cnt).Type
                    Case ParameterType.Active
                        m_intTotalActivesParameters += 1
                    Case ParameterType.Sensor
                        m_intTotalSensorsParameters += 1
                    Case ParameterType.Status
                        m_intTotalStatusParameters += 1
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reflects the last UpdateParametersTypeCounters call, which LoadSpecificTypes and
    ''' SetMainScreenRowsDivision make.
    ''' </summary>
    Public ReadOnly Property TotalMainScreenStatusParameters() As Integer
        Get
            Return m_intTotalStatusParameters
        End Get
    End Property

    Public ReadOnly Property TotalMainScreenSensorsParameters() As Integer
        Get
            Return m_intTotalSensorsParameters
        End Get
    End Property

    Public ReadOnly Property TotalMainScreenActivesParameters() As Integer
        Get
            Return m_intTotalActivesParameters
        End Get
    End Property

    ''' <summary>
    ''' Set by SetMainScreenRowsDivision from GetNumberOfItemInRange, so it counts only rows that
    ''' were both displayed and relevant at that moment.
    ''' </summary>
    Public ReadOnly Property NOFStatusLinesInMainScreenGrid() As Integer
        Get
            Return m_intNOFStatusLinesInMainScreenGrid
        End Get
    End Property

    Public ReadOnly Property NOFSensorsLinesInMainScreenGrid() As Integer
        Get
            Return m_intNOFSensorsLinesInMainScreenGrid
        End Get
    End Property
    Public ReadOnly Property NOFActiveLinesInMainScreenGrid() As Integer
        Get
            Return m_intNOFActiveLinesInMainScreenGrid
        End Get
    End Property

    ''' <summary>
    ''' Includes hidden and irrelevant items, and marker rows until SetMainScreenRowsDivision
    ''' removes them.
    ''' </summary>
    Public ReadOnly Property NumberOfItems() As Integer
        Get
            Return m_structListMainScreenParamsDef.Count
        End Get
    End Property

    ''' <summary>
    ''' Counts the key list from the last UpdateItemsGridIndex, not the current flags.
    ''' </summary>
    Public ReadOnly Property NumberOfDisplayedItems() As Integer
        Get
            Return m_enumListDisplayedItemsKeys.Count
        End Get
    End Property

    ''' <summary>
    ''' Everything outside that list, so irrelevant items count as hidden too. For example, 10 items
    ''' with 7 keys listed gives 3.
    ''' </summary>
    Public ReadOnly Property NumberOfHiddenItems() As Integer
        Get
            Return NumberOfItems - NumberOfDisplayedItems
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so a caller's Add or Remove changes this manager directly and without
    ''' the lock.
    ''' </summary>
    Public ReadOnly Property MainScreenExtendParameters() As List(Of MainScreenParameterExtendDefinition)
        Get
            Return m_structListMainScreenParamsDef
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on every get. Marker rows never appear. With DisplayedItemsOnly set, items
    ''' whose DisplayStatus is False are also left out, while irrelevant items are kept with
    ''' IsRelevant copied.
    ''' </summary>
    Public Property MainScreenParameters(Optional ByVal DisplayedItemsOnly As Boolean = False) As List(Of MainScreenParameterDefinition)
        Get
            Dim ReturnList As New List(Of MainScreenParameterDefinition)

            Dim currentParam As MainScreenParameterDefinition

            ' Section marker keys, kept out of the result.
            Dim excluded As New List(Of MainScreenParametersKeys)({MainScreenParametersKeys.SENSORS_START,
                MainScreenParametersKeys.STATUS_START, MainScreenParametersKeys.RELAYS_START,
                            MainScreenParametersKeys.END_PARAMS})

            For i As Integer = 0 To m_structListMainScreenParamsDef.Count - 1
                If Not excluded.Contains(m_structListMainScreenParamsDef(i).Key) AndAlso (Not DisplayedItemsOnly OrElse m_structListMainScreenParamsDef(i).DisplayStatus) Then
                    currentParam.ParameterKey = m_structListMainScreenParamsDef(i).Key.ToString
                    currentParam.ParameterIsDisplay = m_structListMainScreenParamsDef(i).DisplayStatus
                    currentParam.ParameterName = m_structListMainScreenParamsDef(i).Name.ToString
                    currentParam.IsRelevant = m_structListMainScreenParamsDef(i).IsRelevent
                    ReturnList.Add(currentParam)
                End If
            Next
            Return ReturnList
        End Get

        Set(ByVal value As List(Of MainScreenParameterDefinition))
            ' Walks this manager's item count and reads value at the same positions, so value must
            ' hold at least that many entries. Each entry is applied by its parsed key, not by
            ' position, through UpdateItemsDisplayStatusByKey, so always-display items stay shown
            ' and keys absent from the list are ignored.
            Dim currentItem As MainScreenParametersKeys
            For i As Integer = 0 To m_structListMainScreenParamsDef.Count - 1
                currentItem = CType([Enum].Parse(currentItem.GetType, value(i).ParameterKey), MainScreenParametersKeys)
                UpdateItemsDisplayStatusByKey(currentItem, value(i).ParameterIsDisplay)
            Next

        End Set
    End Property

    Public ReadOnly Property ParametersNames() As List(Of String)
        Get
            Return m_strListMainScreenParamsNames
        End Get
    End Property

    ''' <summary>
    ''' Live list, empty until UpdateItemsGridIndex runs.
    ''' </summary>
    Public ReadOnly Property DisplayedItemsKeys() As List(Of MainScreenParametersKeys)
        Get
            Return m_enumListDisplayedItemsKeys
        End Get
    End Property

    Public ReadOnly Property RelevantItemsKeys() As List(Of MainScreenParametersKeys)
        Get
            Return m_enumListRelevantItemsKeys
        End Get
    End Property

    ''' <summary>
    ''' Getting this property also stores the given type and version as the current controller, so
    ''' later relevance checks use them. It returns each relevant key name once, in list order.
    ''' Relevance text that fails to parse throws out of the getter.
    ''' </summary>
    Public ReadOnly Property RelevantItems(ByVal controllerType As ControllerType, ByVal major As Short, ByVal minor As Short, ByVal revision As Short) As List(Of String)
        Get
            Dim retList As New List(Of String)
            Me.m_enumControllerType = controllerType
            Me.m_intControllerVersion.Clear()
            m_intControllerVersion.Add(major)
            m_intControllerVersion.Add(minor)
            m_intControllerVersion.Add(revision)
            For cnt As Integer = 0 To m_structListMainScreenParamsDef.Count - 1

                If ParameterReleventForDisplay(m_structListMainScreenParamsDef(cnt).ReleventInfo) Then

                    If Not retList.Contains(m_structListMainScreenParamsDef(cnt).Key.ToString) Then
                        retList.Add(m_structListMainScreenParamsDef(cnt).Key.ToString)
                    End If

                End If
            Next
            Return retList
        End Get
    End Property

#End Region

#Region "Public Methods"
#Region "Con/Destructor"

    ''' <summary>
    ''' Leaves the item list empty and fills only the group lists.
    ''' </summary>
    Public Sub New()

        m_structListMainScreenParamsDef = New List(Of MainScreenParameterExtendDefinition)
        ' Adds each of the 22 values 1100–1121 to the four platinum groups. A name containing
        ' BREEDER, such as PLATINUM_PLUS_PRO_BREEDER_STANDARD, also joins ALL_BREEDER_PLATINUMS,
        ' which ends with four members.
        For itm As RelevencyTypes = RelevencyTypes.VIRTUAL_PLATINUM_CONTROLS_START To RelevencyTypes.VIRTUAL_PLATINUM_CONTROLS_END
            ALL_PP.Add(itm)
            ALL_PLATINUMS.Add(itm)
            ALL_NEW_PLATINUMS.Add(itm)
            ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Add(itm)
            If itm.ToString.ToUpper.Contains("BREEDER") Then
                ALL_BREEDER_PLATINUMS.Add(itm)
            End If
        Next
        ' Only the two LAYER(S)_PRECISION values leave the without-layers group. The two
        ' LAYERS_STANDARD values, 1118 and 1119, remain.
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Remove(RelevencyTypes.PLATINUM_PLUS_LAYERS_PRECISION)
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Remove(RelevencyTypes.PLATINUM_PLUS_PRO_LAYER_PRECISION)

    End Sub

    ''' <summary>
    ''' Same group setup, then loads the file. The load result is discarded, so a missing file or a
    ''' bad row leaves the list empty or holding the rows read before the failure, with no error
    ''' raised.
    ''' </summary>
    Public Sub New(ByVal _MainScreenParamsFileName As String, ByVal DisplayLanguage As Lang)

        For itm As RelevencyTypes = RelevencyTypes.VIRTUAL_PLATINUM_CONTROLS_START To RelevencyTypes.VIRTUAL_PLATINUM_CONTROLS_END
            ALL_PP.Add(itm)
            ALL_PLATINUMS.Add(itm)
            ALL_NEW_PLATINUMS.Add(itm)
            ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Add(itm)
            If itm.ToString.ToUpper.Contains("BREEDER") Then
                ALL_BREEDER_PLATINUMS.Add(itm)
            End If
        Next
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Remove(RelevencyTypes.PLATINUM_PLUS_LAYERS_PRECISION)
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Remove(RelevencyTypes.PLATINUM_PLUS_PRO_LAYER_PRECISION)

        LoadMainScreenListFromFile(_MainScreenParamsFileName, DisplayLanguage)

    End Sub


    ''' <summary>
    ''' Type and version must be stored before CopyData, because CopyData computes each item's
    ''' IsRelevent from them.
    ''' </summary>
    Public Sub New(ByVal ControllerType As ControllerType, ByVal controllerVersion() As Integer, ByVal ParameterData As List(Of MainScreenParameterExtendDefinition))
        For itm As RelevencyTypes = RelevencyTypes.VIRTUAL_PLATINUM_CONTROLS_START To RelevencyTypes.VIRTUAL_PLATINUM_CONTROLS_END
            ALL_PP.Add(itm)
            ALL_PLATINUMS.Add(itm)
            ALL_NEW_PLATINUMS.Add(itm)
            ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Add(itm)
            If itm.ToString.ToUpper.Contains("BREEDER") Then
                ALL_BREEDER_PLATINUMS.Add(itm)
            End If
        Next
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Remove(RelevencyTypes.PLATINUM_PLUS_LAYERS_PRECISION)
        ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Remove(RelevencyTypes.PLATINUM_PLUS_PRO_LAYER_PRECISION)

        m_enumControllerType = ControllerType
        m_intControllerVersion.AddRange(controllerVersion)
        CopyData(ParameterData)
    End Sub

#End Region

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Returns False when the file is missing or a data row fails to parse, and True otherwise.
    ''' True includes the case where the header shows a delimiter problem and nothing loads. The
    ''' list is cleared first, so a False result leaves it empty or partly filled.
    ''' </summary>
    Private Function LoadMainScreenListFromFile(ByVal _FileName As String, ByVal DisplayLanguage As Lang) As Boolean

        Dim command As String = ","
        Dim splittedCmd() As String
        Dim isCSVFile As Boolean = False
        Dim Delimeters() As String
        Dim tmpEnc As System.Text.Encoding
        Dim ItemIndexInGrid As Integer = 0
        Dim fileExist As Boolean
        Dim tmpParam As MainScreenParameterExtendDefinition
        Dim StatusVariable As ParameterType = ParameterType.Status

        Dim Delimiter As Char
        tmpEnc = System.Text.Encoding.Default
        ' One entry per distinct Lang value, ordered by value. Each value is used as a column
        ' index when filling AllLanguageNames.
        Dim languages As Lang() = CType([Enum].GetValues(DisplayLanguage.GetType()), Lang()).Distinct.ToArray
        m_structListMainScreenParamsDef.Clear()
        If Not My.Computer.FileSystem.FileExists(_FileName) Then Return False
        Dim fs As New System.IO.FileStream(_FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        ' Reads the first four bytes for a byte order mark: EF BB BF is UTF-8, FF FE and FE FF are
        ' UTF-16 little- and big-endian, and 00 00 FE FF is UTF-32 big-endian. Any of them selects
        ' Encoding.Unicode; otherwise the system default code page is used.
        If fs.CanSeek Then
            Dim ByteArray(4) As Byte
            fs.Read(ByteArray, 0, 4)
            If ((ByteArray(0) = 239 And ByteArray(1) = 187 And ByteArray(2) = 191) Or
                (ByteArray(0) = 255 And ByteArray(1) = 254) Or
                (ByteArray(0) = 254 And ByteArray(1) = 255) Or
                (ByteArray(0) = 0 And ByteArray(1) = 0 And ByteArray(2) = 254 And ByteArray(3) = 255)) Then
                tmpEnc = System.Text.Encoding.Unicode
            Else
                tmpEnc = System.Text.Encoding.Default
            End If
        End If
        ' Closed before TextFieldParser reopens the file by name.
        fs.Close()
        ' The first pass reads only the header to pick the delimiter. A header that doesn't split
        ' on commas is taken as tab-separated.
        Using MyReader As New FileIO.TextFieldParser(_FileName, tmpEnc)

            MyReader.SetDelimiters(command)
            splittedCmd = MyReader.ReadFields()
            If splittedCmd.Length = 1 Then
                command = vbTab
            End If
        End Using

        fileExist = My.Computer.FileSystem.FileExists(_FileName)

        If fileExist Then
            Using MyReader As New FileIO.TextFieldParser(_FileName, tmpEnc)

                MyReader.SetDelimiters(command)
                ' In the second pass the header row is read and discarded. If it still yields one
                ' field under the chosen delimiter, a message box is shown and no rows load.
                splittedCmd = MyReader.ReadFields()
                If splittedCmd.Length = 1 Then
                    MessageBox.Show("There is a delimiter problem in the file")
                Else
                    ' Any exception in a row, such as an unknown key name or a row with fewer than
                    ' 26 fields, ends the load with False. Rows already added stay in the list.
                    Do While Not MyReader.EndOfData
                        Try
                            splittedCmd = MyReader.ReadFields()
                            ' Rows with a blank first field are skipped and take no grid index.
                            If Trim(splittedCmd(0)) <> "" Then
                                tmpParam = New MainScreenParameterExtendDefinition
                                ' Column 0 must parse as a MainScreenParametersKeys member.
                                tmpParam.Key = CType([Enum].Parse(tmpParam.Key.GetType(), splittedCmd(0)), MainScreenParametersKeys)
                                ' The Lang value is the column index of that language's name, and
                                ' a blank cell falls back to column 1. For example, with
                                ' DisplayLanguage at 3 and column 3 empty, the name comes from
                                ' column 1.
                                tmpParam.Name = splittedCmd(DisplayLanguage)

                                If tmpParam.Name = "" Then
                                    tmpParam.Name = splittedCmd(1)
                                End If

                                tmpParam.AllLanguageNames = New List(Of String)
                                ' Stored in Lang value order. SetMemberDefaultValuesToAllItems
                                ' later indexes this list by Lang value, which reaches the
                                ' matching column only while the Lang values run 0, 1, 2 and so on
                                ' without gaps.
                                For i As Integer = 0 To languages.Length - 1
                                    tmpParam.AllLanguageNames.Add(splittedCmd(languages(i)))
                                Next

                                ' Every loaded row starts displayed, not always-displayed, and at
                                ' the next grid index, with marker rows counted.
                                tmpParam.DisplayStatus = True
                                tmpParam.IndexInGrid = ItemIndexInGrid
                                tmpParam.AllwayDisplay = False

                                ' Column 25 holds the relevance text that
                                ' ParameterReleventForDisplay reads.
                                tmpParam.ReleventInfo = splittedCmd(25)
                                ' A marker row switches the type for itself and every following
                                ' row until the next marker. Rows before any marker are Status.
                                Select Case tmpParam.Key
                                    Case MainScreenParametersKeys.STATUS_START
                                        StatusVariable = ParameterType.Status

                                    Case MainScreenParametersKeys.SENSORS_START
                                        StatusVariable = ParameterType.Sensor

                                    Case MainScreenParametersKeys.RELAYS_START
                                        StatusVariable = ParameterType.Active
                                End Select

                                tmpParam.IsRelevent = True ' I'm not ignoring the releven param in the text file here
                                tmpParam.Type = StatusVariable
                                ItemIndexInGrid += 1

                                m_structListMainScreenParamsDef.Add(tmpParam)
                                m_strListMainScreenParamsNames.Add(tmpParam.Name)
                            Else
                                Dim ab As Integer = 1
                            End If
                        Catch ex As Exception
                            Return False
                        End Try
                    Loop
                End If
            End Using

        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only these fields are carried over. IsRelevent is recomputed for the current controller
    ''' instead of copied, while Type and values keep their defaults.
    ''' </summary>
    Private Sub CopyData(ByVal ParameterData As List(Of MainScreenParameterExtendDefinition))
        m_structListMainScreenParamsDef.Clear()
        Dim tmpParam As MainScreenParameterExtendDefinition


        For indx As Integer = 0 To ParameterData.Count - 1
            tmpParam = New MainScreenParameterExtendDefinition
            tmpParam.AllwayDisplay = ParameterData(indx).AllwayDisplay
            tmpParam.DisplayStatus = ParameterData(indx).DisplayStatus
            tmpParam.IndexInGrid = ParameterData(indx).IndexInGrid
            ' Throws out of CopyData, and so out of the constructor, if an item's relevance text
            ' can't be parsed.
            tmpParam.IsRelevent = ParameterReleventForDisplay(ParameterData(indx).ReleventInfo)

            tmpParam.Key = ParameterData(indx).Key
            tmpParam.Name = ParameterData(indx).Name
            ' Assigns the same List(Of String) object, so edits made to it through either item
            ' show in both.
            tmpParam.AllLanguageNames = ParameterData(indx).AllLanguageNames

            tmpParam.ReleventInfo = ParameterData(indx).ReleventInfo
            m_structListMainScreenParamsDef.Add(tmpParam)
        Next

    End Sub


    ''' <summary>
    ''' Applies each listed display flag by key, then sets every always-display name back to shown.
    ''' Items marked AllwayDisplay ignore a False flag inside UpdateItemData.
    ''' </summary>
    Private Sub SetDisplayStatus(ByVal ParameterList As List(Of MainScreenParameterDefinition))
        ' Skips the list when nothing is loaded. Each key must parse as a MainScreenParametersKeys
        ' name or the call throws.
        If m_structListMainScreenParamsDef.Count > 0 Then
            For Each param As MainScreenParameterDefinition In ParameterList
                UpdateItemsDisplayStatusByKey(CType([Enum].Parse(GetType(MainScreenParametersKeys), param.ParameterKey), MainScreenParametersKeys), param.ParameterIsDisplay)
            Next
        End If

        If Not IsNothing(m_strListAllwaysDisplayParamsNames) Then
            For m_intItemIndex = 0 To m_strListAllwaysDisplayParamsNames.Count - 1
                UpdateItemsDisplayStatusByKey(m_strListAllwaysDisplayParamsNames(m_intItemIndex), True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Once this is set, UpdateItemData refuses to hide the item.
    ''' </summary>
    Private Sub SetParamToAllwayDisplay(ByVal itemName As String)
        UpdateItemData(itemName, MainScreenParameterDefinitionStructMembers.AllwayDisplay, True, 0)
    End Sub

    ''' <summary>
    ''' The criteria come from m_strSearchItemBy and m_strItemToSearch or m_strNameToSearch because
    ''' FindIndex passes the predicate only the item. Set them before each search.
    ''' </summary>
    Private Function FindItem(ByVal item As MainScreenParameterExtendDefinition) As Boolean
        If IsNothing(item) Then
            Return False
        End If
        ' Any other mode string matches nothing.
        Select Case m_strSearchItemBy
            Case "Key"
                If item.Key = m_strItemToSearch Then
                    Return True
                End If
            Case "Name"
                If item.Name = m_strNameToSearch Then
                    Return True
                End If

        End Select
        Return False
    End Function

    ''' <summary>
    ''' Resets m_structItem, then leaves the first matching position in m_intItemIndex, or -1. With
    ''' duplicate keys only the first is ever found.
    ''' </summary>
    Private Function ItemExist(ByVal ItemKey As MainScreenParametersKeys) As Boolean
        m_structItem = Nothing
        m_strItemToSearch = ItemKey
        m_strSearchItemBy = "Key"
        m_intItemIndex = m_structListMainScreenParamsDef.FindIndex(AddressOf FindItem)
        If m_intItemIndex < 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the item at m_intItemIndex without a range check, so the caller must have set a valid
    ''' position. With RemoveTheItem True the item is taken out, and the caller must Insert it back
    ''' at the same index to keep the order.
    ''' </summary>
    Private Function GetItem(Optional ByVal RemoveTheItem As Boolean = True) As Boolean

        m_structItem = m_structListMainScreenParamsDef(m_intItemIndex)
        If RemoveTheItem Then
            m_structListMainScreenParamsDef.RemoveAt(m_intItemIndex)
        End If
        Return True
    End Function


    ''' <summary>
    ''' Changes one member of the item with the given key, under the lock. An absent key does
    ''' nothing, and an exception is logged rather than thrown. value arrives as Object and is
    ''' converted on assignment, so a value of the wrong type ends in the log.
    ''' </summary>
    Private Sub UpdateItemData(ByVal ItemKey As MainScreenParametersKeys, ByVal DataToUpdate As MainScreenParameterDefinitionStructMembers, ByVal value As Object, ByVal srcControllerNumber As Byte)
        SyncLock m_objSyncLock
            Try
                If Not ItemExist(ItemKey) Then
                    Exit Sub
                End If
                ' The item is copied out of the list, changed, and written back at the same index, so
                ' list order and every other item's position stay as they were; m_intItemIndex
                ' must still hold the position ItemExist found.
                GetItem(False)
                Select Case DataToUpdate
                    Case MainScreenParameterDefinitionStructMembers.IndexInGrid
                        m_structItem.IndexInGrid = value
                    Case MainScreenParameterDefinitionStructMembers.DisplayStatus
                        ' Items marked AllwayDisplay refuse to be hidden. Leaving here skips the
                        ' write-back, and SyncLock still releases the lock.
                        If m_structItem.AllwayDisplay And value = False Then Exit Sub
                        m_structItem.DisplayStatus = value

                    Case MainScreenParameterDefinitionStructMembers.value
                        ' Value keeps a separate entry per source controller number.
                        m_structItem.Value(srcControllerNumber) = value

                    Case MainScreenParameterDefinitionStructMembers.AllwayDisplay
                        m_structItem.AllwayDisplay = value

                    Case MainScreenParameterDefinitionStructMembers.IsRelevent
                        m_structItem.IsRelevent = value
                    Case MainScreenParameterDefinitionStructMembers.Name
                        m_structItem.Name = value
                End Select
                m_structListMainScreenParamsDef(m_intItemIndex) = m_structItem
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsMainScreenParameterManager", "UpdateItemData", 0, 0, ex.ToString, 0, False, "", False)
            End Try
        End SyncLock

    End Sub

    ''' <summary>
    ''' Works on the item at m_intItemIndex, which the calling loop sets, by removing it and
    ''' inserting the changed copy at the same index. It takes no key, and the loops below call it
    ''' once per position.
    ''' </summary>
    Private Sub SetMemberDefaultValuesToAllItems(ByVal MemberToUpdate As MainScreenParameterDefinitionStructMembers, ByVal value As Object, ByVal srcControllerNumber As Byte)
        SyncLock m_objSyncLock
            GetItem(True)
            Select Case MemberToUpdate
                Case MainScreenParameterDefinitionStructMembers.Name
                    ' value is a Lang, and the name at that position replaces Name, falling back
                    ' to entry 1 when blank. For example, value 2 with entry 2 blank takes entry
                    ' 1.
                    If m_structItem.AllLanguageNames(value) <> "" Then
                        m_structItem.Name = m_structItem.AllLanguageNames(value)
                    Else
                        m_structItem.Name = m_structItem.AllLanguageNames(1)
                    End If
                Case MainScreenParameterDefinitionStructMembers.IndexInGrid
                    m_structItem.IndexInGrid = value
                Case MainScreenParameterDefinitionStructMembers.DisplayStatus
                    If m_structItem.AllwayDisplay And value = False Then Exit Sub
                    m_structItem.DisplayStatus = value

                Case MainScreenParameterDefinitionStructMembers.value
                    m_structItem.Value(srcControllerNumber) = value

                Case MainScreenParameterDefinitionStructMembers.AllwayDisplay
                    m_structItem.AllwayDisplay = value

                Case MainScreenParameterDefinitionStructMembers.IsRelevent
                    m_structItem.IsRelevent = value
            End Select
            m_structListMainScreenParamsDef.Insert(m_intItemIndex, m_structItem)

        End SyncLock

    End Sub

    ''' <summary>
    ''' Decides whether the relevance text names the current controller type and, for named models,
    ''' whether its version meets the requirement. The first controller entry that matches wins.
    ''' </summary>
    Private Function ParameterReleventForDisplay(ByVal _Relevency As String) As Boolean

        ' A # or an empty cell marks a parameter relevant to no controller.
        If _Relevency = "#" Or _Relevency = "" Then
            'Not Relevent
            Return False
        End If

        ' The relevance text holds two bracketed lists split at the first comma: controllers, then
        ' versions, each separated by semicolons. The Nth version belongs to the Nth controller.
        ' Example "[AC;PLATINUM_PRO],[4.2;xx]" matches an AC model of version 4.2 or later, or a
        ' Platinum Pro of any version.
        Dim RelevenctControllers As String = _Relevency.Split(CChar(","))(0)
        ' Text without a comma throws here. LoadSpecificTypes catches and logs that per item,
        ' while RelevantItems and CopyData let it propagate.
        Dim RelevenctVersions As String = _Relevency.Split(CChar(","))(1)
        RelevenctControllers = RelevenctControllers.Replace("[", "").Replace("]", "")
        RelevenctVersions = RelevenctVersions.Replace("[", "").Replace("]", "")

        Dim RelevenctControllersList() As String = RelevenctControllers.Split(CChar(";"))

        Dim _itemType As RelevencyTypes

        'Loop over the names of the relevant controllers.
        For ControllerIndex As Integer = 0 To RelevenctControllersList.Length - 1
            ' Each name must parse as a RelevencyTypes member or the check throws. The controller
            ' type is converted with Val and cast to RelevencyTypes, so group membership and
            ' direct matches compare the two enums by number, not by name.
            _itemType = CType([Enum].Parse(_itemType.GetType(), RelevenctControllersList(ControllerIndex)), RelevencyTypes)
            'compare it with the current controller
            Select Case _itemType

                ' ALL and every group name other than AC match on type alone and never consult the
                ' version list.
                Case RelevencyTypes.ALL
                    Return True

                Case RelevencyTypes.ALL_P
                    If Me.ALL_PLATINUMS.Contains(CType(Val(m_enumControllerType), RelevencyTypes)) Then
                        Return True
                    End If

                Case RelevencyTypes.ALL_PP
                    If ALL_PP.Contains(CType(Val(m_enumControllerType), RelevencyTypes)) Then
                        Return True
                    End If

                Case RelevencyTypes.ALL_BREEDER_PLATINUMS
                    If Me.ALL_BREEDER_PLATINUMS.Contains(CType(Val(m_enumControllerType), RelevencyTypes)) Then
                        Return True
                    End If

                Case RelevencyTypes.ALL_NEW_PLATINUMS
                    If ALL_NEW_PLATINUMS.Contains(CType(Val(m_enumControllerType), RelevencyTypes)) Then
                        Return True
                    End If

                Case RelevencyTypes.ALL_NEW_PLATINUMS_WITHOUT_LAYERS
                    If ALL_NEW_PLATINUMS_WITHOUT_LAYERS.Contains(CType(Val(m_enumControllerType), RelevencyTypes)) Then
                        Return True
                    End If

                ' An AC match checks the version at this controller's position, and an empty
                ' version list accepts any version. Continue For moves on to the next name when
                ' the version falls short.
                Case RelevencyTypes.AC

                    If Me.ALL_AC.Contains(CType(Val(m_enumControllerType), RelevencyTypes)) Then
                        'Need to check also version
                        If RelevenctVersions = "" Then
                            Return True
                        ElseIf (CheckVersion(ControllerIndex, RelevenctVersions)) Then
                            Return True
                        End If
                        Continue For
                    End If

                ' A direct model name. For example, "[PLATINUM_PRO;AC],[xx;4.2]" with a Platinum
                ' Pro controller matches at index 0, and CheckVersion(0) sees xx and accepts.
                Case Else
                    If (Val(_itemType) = Val(m_enumControllerType)) Then
                        If RelevenctVersions = "" Then
                            Return True
                        ElseIf CheckVersion(ControllerIndex, RelevenctVersions) Then
                            Return True
                        End If
                    End If
            End Select
        Next

        Return False
    End Function


    ''' <summary>
    ''' Compares the controller version with the required version at the given position in the
    ''' semicolon list, and xx at any level accepts everything from there down. The list must have
    ''' an entry at index, and that entry needs a minor part whenever the majors are equal. Against
    ''' required 4.2.5, versions 5.0.0, 4.3.0 and 4.2.7 pass, while 4.2.3 and 4.1.9 fail.
    ''' </summary>
    Private Function CheckVersion(ByVal index As Integer, ByVal VersionsParts As String) As Boolean

        Dim versions As String() = VersionsParts.Split(CChar(";"))

        'parse the version to be checked into its parts
        If versions(index) = "xx" Then
            Return True
        End If
        Dim ver = versions(index).Split("."c)
        ' and compare the relevent version: a later major version is relevant whatever its minor
        If m_intControllerVersion(MAJOR) > Val(ver(MAJOR)) Then
            Return True
        End If
        ' The major can't be greater here, so this branch runs only for equal majors.
        If m_intControllerVersion(MAJOR) >= Val(ver(MAJOR)) Then
            ' check the minor version
            If ver(MINOR) = "xx" Then
                Return True
            End If
            If m_intControllerVersion(MINOR) >= Val(ver(MINOR)) Then
                'check the revision
                If ver.Length <= 2 Then
                    'No Revision data in this version
                    Return True
                Else
                    If ver(REVISION) = "xx" Then
                        Return True
                    End If
                    ' A higher minor passes whatever the revision. Only an equal minor needs a
                    ' revision at or above the required one.
                    If m_intControllerVersion(MINOR) > Val(ver(MINOR)) OrElse m_intControllerVersion(REVISION) >= Val(ver(REVISION)) Then
                        Return True
                    End If
                    Return False
                End If
            End If
            Return False
        End If
        Return False
    End Function

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Looks up by display name, so the result depends on the current language. Returns the first
    ''' match or -1.
    ''' </summary>
    Public Function GetItemListIndex(ByVal ItemName As String) As Integer

        m_strNameToSearch = ItemName
        m_strSearchItemBy = "Name"
        m_intItemIndex = m_structListMainScreenParamsDef.FindIndex(AddressOf FindItem)
        If m_intItemIndex < 0 Then
            Return -1
        End If
        Return m_intItemIndex

    End Function

    ''' <summary>
    ''' With the key absent the function ends without Return and so yields 0, the same as the first
    ''' grid position.
    ''' </summary>
    Public Function GetItemIndexInGrid(ByVal ItemKey As MainScreenParametersKeys) As Integer
        If ItemExist(ItemKey) Then
            Return m_structListMainScreenParamsDef(m_intItemIndex).IndexInGrid
        Else
        End If

    End Function

    ''' <summary>
    ''' Same search as ItemExist but leaves m_structItem untouched and returns the position, or -1
    ''' when absent.
    ''' </summary>
    Public Function GetItemIndex(ByVal ItemKey As MainScreenParametersKeys) As Integer
        m_strItemToSearch = ItemKey
        m_strSearchItemBy = "Key"
        m_intItemIndex = m_structListMainScreenParamsDef.FindIndex(AddressOf FindItem)
        If m_intItemIndex < 0 Then
            Return -1
        End If
        Return m_intItemIndex
    End Function

    ''' <summary>
    ''' Returns an empty string, not Nothing, for an absent key.
    ''' </summary>
    Public Function GetItemValueByKey(ByVal ItemKey As MainScreenParametersKeys, ByVal srcControllerNumber As Byte) As Object
        If ItemExist(ItemKey) Then
            Return m_structListMainScreenParamsDef(m_intItemIndex).Value(srcControllerNumber)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Only negative indexes are rejected. An index at or past the count throws.
    ''' </summary>
    Public Function GetItemValueByIndex(ByVal ItemIndex As Integer, ByVal srcControllerNumber As Byte) As Object
        m_intItemIndex = ItemIndex
        Dim retvalue As Object = Nothing
        If m_intItemIndex > -1 Then
            Return m_structListMainScreenParamsDef(m_intItemIndex).Value(srcControllerNumber)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Any exception is reported to the debug output with the key and answered with an empty
    ''' string.
    ''' </summary>
    Public Function GetItemNameByKey(ByVal ItemKey As MainScreenParametersKeys) As String
        Try
            m_strItemToSearch = ItemKey
            m_strSearchItemBy = "Key"
            m_intItemIndex = m_structListMainScreenParamsDef.FindIndex(AddressOf FindItem)
            If m_intItemIndex < 0 Then
                Return ""
            End If
            Return m_structListMainScreenParamsDef(m_intItemIndex).Name
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Requested key: {0}", ItemKey)
            Return ""
        End Try

    End Function

    Public Function GetItemNameByIndex(ByVal ItemIndex As Integer) As String
        Return m_structListMainScreenParamsDef(ItemIndex).Name
    End Function

    ''' <summary>
    ''' Takes the key as a String converted with CType rather than Enum.Parse. An absent key reads
    ''' as hidden.
    ''' </summary>
    Public Function GetItemDisplayStatusByKey(ByVal ItemKey As String) As Boolean
        m_strItemToSearch = CType(ItemKey, MainScreenParametersKeys)
        m_strSearchItemBy = "Key"
        m_intItemIndex = m_structListMainScreenParamsDef.FindIndex(AddressOf FindItem)
        If m_intItemIndex < 0 Then
            Return False
        End If
        Return GetItemDisplayStatusByIndex(m_intItemIndex)
    End Function


    Public Function GetItemDisplayStatusByIndex(ByVal ItemIndex As Integer) As Boolean
        Return m_structListMainScreenParamsDef(ItemIndex).DisplayStatus
    End Function

    ''' <summary>
    ''' No range check, so the index must be valid.
    ''' </summary>
    Public Function ItemRelevant(ByVal ItemIndex As Integer) As Boolean
        Return m_structListMainScreenParamsDef(ItemIndex).IsRelevent
    End Function
    ''' <summary>
    ''' An absent key reads as not relevant.
    ''' </summary>
    Public Function ItemRelevant(ByVal ItemKey As MainScreenParametersKeys) As Boolean
        If ItemExist(ItemKey) Then
            Return m_structListMainScreenParamsDef(m_intItemIndex).IsRelevent
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Counts the items between two keys by list position, so it needs the marker rows still
    ''' present. STATUS_START is taken to sit at position 0 and always starts the count at 1,
    ''' whatever IncludeStartItem says, and END_PARAMS runs the range to the list end. With
    ''' CountDisplayedItemOnly only items both displayed and relevant count; otherwise the position
    ''' difference is returned.
    ''' </summary>
    Public Function GetNumberOfItemInRange(Optional ByVal StartItem As MainScreenParametersKeys = MainScreenParametersKeys.STATUS_START,
                                           Optional ByVal StopItem As MainScreenParametersKeys = MainScreenParametersKeys.END_PARAMS,
                                           Optional ByVal IncludeStartItem As Boolean = False,
                                           Optional ByVal IncludeStopItem As Boolean = False,
                                           Optional ByVal CountDisplayedItemOnly As Boolean = True) As Integer

        Dim startIndex As Integer
        Dim stopIndex As Integer
        If StartItem = MainScreenParametersKeys.STATUS_START Then
            startIndex = 1
        Else
            startIndex = GetItemIndex(StartItem)
            If Not IncludeStartItem Then
                startIndex += 1
            End If
        End If
        If StopItem = MainScreenParametersKeys.END_PARAMS Then
            stopIndex = m_structListMainScreenParamsDef.Count
        Else
            ' An absent stop key gives -1, so the displayed-only count is 0.
            stopIndex = GetItemIndex(StopItem)
            If IncludeStopItem Then

                stopIndex += 1
            End If
        End If
        Dim NumOfItems As Integer
        If CountDisplayedItemOnly Then
            ' Take [STATUS_START, A, B, SENSORS_START, C, D, RELAYS_START, …] with every row shown
            ' and relevant. The status range runs from 1 up to 3, giving A and B, a count of 2.
            ' The sensor range starts at 3 + 1 = 4 and stops before 6, giving C and D, also 2.
            For i As Integer = startIndex To stopIndex - 1
                If m_structListMainScreenParamsDef(i).DisplayStatus And m_structListMainScreenParamsDef(i).IsRelevent Then NumOfItems += 1
            Next
        Else
            NumOfItems = stopIndex - startIndex
        End If

        Return NumOfItems


    End Function

    ''' <summary>
    ''' Stores value under the given source controller number. An absent key is ignored.
    ''' </summary>
    Public Sub UpdateItemValueByKey(ByVal ItemKey As MainScreenParametersKeys, ByVal value As Object, ByVal srcControllerNumber As Byte)
        UpdateItemData(ItemKey, MainScreenParameterDefinitionStructMembers.value, value, srcControllerNumber)
    End Sub

    ''' <summary>
    ''' srcControllerNumber has no effect on the Name member.
    ''' </summary>
    Public Sub UpdateItemNameByKey(ByVal ItemKey As MainScreenParametersKeys, ByVal value As Object, ByVal srcControllerNumber As Byte)
        UpdateItemData(ItemKey, MainScreenParameterDefinitionStructMembers.Name, value, srcControllerNumber)
    End Sub

    ''' <summary>
    ''' Numbers the items that are both displayed and relevant as 0, 1, 2 and so on in list order,
    ''' and rebuilds both key lists in the same pass. Items left out keep their previous
    ''' IndexInGrid. For example, A shown, B hidden, C shown and D shown but irrelevant gives A 0
    ''' and C 1, displayed keys [A, C] and relevant keys [A, B, C].
    ''' </summary>
    Public Sub UpdateItemsGridIndex()
        Dim GridIndex As Integer = 0
        m_enumListDisplayedItemsKeys.Clear()
        m_enumListRelevantItemsKeys.Clear()
        Dim currentKey As MainScreenParametersKeys
        For i As Integer = 0 To m_structListMainScreenParamsDef.Count - 1
            If m_structListMainScreenParamsDef(i).DisplayStatus And m_structListMainScreenParamsDef(i).IsRelevent Then
                currentKey = m_structListMainScreenParamsDef(i).Key
                m_enumListDisplayedItemsKeys.Add(currentKey)
                ' UpdateItemData writes back at the same index, so i still points at this item
                ' afterwards.
                UpdateItemData(currentKey, MainScreenParameterDefinitionStructMembers.IndexInGrid, GridIndex, 0)
                GridIndex += 1
            End If
            If m_structListMainScreenParamsDef(i).IsRelevent Then m_enumListRelevantItemsKeys.Add(m_structListMainScreenParamsDef(i).Key)
        Next

    End Sub

    ''' <summary>
    ''' Items marked AllwayDisplay ignore False. DisplayedItemsKeys is not refreshed here;
    ''' UpdateItemsGridIndex does that.
    ''' </summary>
    Public Sub UpdateItemsDisplayStatusByKey(ByVal ItemKey As MainScreenParametersKeys, Optional ByVal NewDisplayStatus As Boolean = True)
        UpdateItemData(ItemKey, MainScreenParameterDefinitionStructMembers.DisplayStatus, NewDisplayStatus, 0)
    End Sub


    ''' <summary>
    ''' m_intItemIndex doubles as the loop variable because SetMemberDefaultValuesToAllItems reads
    ''' the position from it. The count stays the same through each step since the item is
    ''' reinserted.
    ''' </summary>
    Public Sub SetAllParametersDisplayStatusToDisplay()
        For m_intItemIndex = 0 To m_structListMainScreenParamsDef.Count - 1
            SetMemberDefaultValuesToAllItems(MainScreenParameterDefinitionStructMembers.DisplayStatus, True, 0)
        Next
    End Sub

    ''' <summary>
    ''' Sets each item's value for this source controller to an empty string, using the same
    ''' per-position loop.
    ''' </summary>
    Public Sub ResetAllParametersValues(ByVal srcControllerNumber As Byte)
        For m_intItemIndex = 0 To m_structListMainScreenParamsDef.Count - 1
            SetMemberDefaultValuesToAllItems(MainScreenParameterDefinitionStructMembers.value, "", srcControllerNumber)
        Next
    End Sub

    ''' <summary>
    ''' Removes the first match only. Grid indexes and the two key lists aren't refreshed until
    ''' UpdateItemsGridIndex runs.
    ''' </summary>
    Public Sub RemoveItem(ByVal ItemKey As MainScreenParametersKeys)
        m_intItemIndex = GetItemIndex(ItemKey)
        If m_intItemIndex > -1 Then m_structListMainScreenParamsDef.RemoveAt(m_intItemIndex)
    End Sub

    ''' <summary>
    ''' Each key is searched afresh because earlier removals shift the later positions.
    ''' </summary>
    Public Sub RemoveItems(ByVal ParamArray ItemsKeyslist() As MainScreenParametersKeys)
        For Each key As MainScreenParametersKeys In ItemsKeyslist
            m_intItemIndex = GetItemIndex(key)
            If m_intItemIndex > -1 Then m_structListMainScreenParamsDef.RemoveAt(m_intItemIndex)
        Next
    End Sub

    Public Sub ShowRelevantTypeOnly()

    End Sub


    ''' <summary>
    ''' Collects the keys relevant to at least one of the given controllers and clears IsRelevent on
    ''' every other item. It never sets the flag back to True, so an item cleared earlier stays
    ''' cleared. Afterwards the current controller fields hold the last entry, and an empty list
    ''' marks every item not relevant. The type counters are recomputed at the end.
    ''' </summary>
    Public Sub LoadSpecificTypes(ByVal TypeToLoad As List(Of ControllerInfo))


        Dim relevntItemList As New List(Of Integer)
        Dim nonRelevntItemList As New List(Of MainScreenParametersKeys)
        Try
            For i As Integer = 0 To TypeToLoad.Count - 1
                m_enumControllerType = TypeToLoad(i).ControllerType


                Me.m_intControllerVersion.Clear()
                m_intControllerVersion.Add(TypeToLoad(i).ControllerVersionMajor)
                m_intControllerVersion.Add(TypeToLoad(i).ControllerVersionMinor)
                m_intControllerVersion.Add(TypeToLoad(i).ControllerVersionRevision)

                For j As Integer = 0 To m_structListMainScreenParamsDef.Count - 1

                    Try
                        ' A relevance check that throws is logged and counts as no match for this
                        ' controller.
                        If ParameterReleventForDisplay(m_structListMainScreenParamsDef(j).ReleventInfo) Then
                            If Not relevntItemList.Contains(CType(m_structListMainScreenParamsDef(j).Key, Integer)) Then relevntItemList.Add(CType(m_structListMainScreenParamsDef(j).Key, Integer))
                        End If
                    Catch ex As Exception
                        Utilities.WriteErrorToFile("clsMainScreenParameterManager", "LoadSpecificTypes", 0, 0, "While checking " & CType(m_structListMainScreenParamsDef(j).Key, Integer).ToString & " (key info: " & m_structListMainScreenParamsDef(j).ReleventInfo & "):" & vbNewLine & ex.ToString, 0, False, "", False)
                    End Try
                Next

            Next
            'INASB-35-24 ADDING/ DELETEING PARAMETER TO MAIN SCREEN
            For n As Integer = 0 To m_structListMainScreenParamsDef.Count - 1
                ' Keys are gathered first and then each cleared through UpdateItemData, which
                ' finds the first item with that key.
                If Not relevntItemList.Contains(m_structListMainScreenParamsDef(n).Key) Then
                    nonRelevntItemList.Add(m_structListMainScreenParamsDef(n).Key)
                End If
            Next
            For o As Integer = 0 To nonRelevntItemList.Count - 1
                UpdateItemData(nonRelevntItemList(o), MainScreenParameterDefinitionStructMembers.IsRelevent, False, 0)

            Next

            UpdateParametersTypeCounters()

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsMainScreenParameterManager", "LoadSpecificTypes", 0, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: the section counts need the marker rows in place, the markers are then
    ''' removed, and only after that are grid indexes and type counters rebuilt without them. The
    ''' counts read IsRelevent, so relevance should be settled first. A second call finds no
    ''' markers, so it counts 0 status and 0 sensor rows and puts every shown row under actives.
    ''' </summary>
    Public Sub SetMainScreenRowsDivision()
        m_intNOFStatusLinesInMainScreenGrid = GetNumberOfItemInRange(MainScreenParametersKeys.STATUS_START,
                            MainScreenParametersKeys.SENSORS_START, False, False)
        m_intNOFSensorsLinesInMainScreenGrid = GetNumberOfItemInRange(MainScreenParametersKeys.SENSORS_START,
                                                          MainScreenParametersKeys.RELAYS_START, False, False)
        m_intNOFActiveLinesInMainScreenGrid = GetNumberOfItemInRange(MainScreenParametersKeys.RELAYS_START,
                                                    MainScreenParametersKeys.END_PARAMS, False, False)

        RemoveItems(MainScreenParametersKeys.STATUS_START, MainScreenParametersKeys.SENSORS_START,
                   MainScreenParametersKeys.RELAYS_START, MainScreenParametersKeys.END_PARAMS)
        UpdateItemsGridIndex()
        UpdateParametersTypeCounters()
    End Sub


    ''' <summary>
    ''' Replaces each item's Name from its AllLanguageNames at the new language's position.
    ''' ParametersNames keeps the load-time names.
    ''' </summary>
    Public Sub SetLanguage(ByVal NewLanguage As Lang)
        For m_intItemIndex = 0 To m_structListMainScreenParamsDef.Count - 1
            SetMemberDefaultValuesToAllItems(MainScreenParameterDefinitionStructMembers.Name, NewLanguage, 0)
        Next
    End Sub

#End Region

End Class
