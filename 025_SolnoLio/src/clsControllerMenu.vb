' Loads menu items from a comma- or tab-delimited file that holds one column per language plus
' fixed attribute columns. On BuildMenu it narrows them to the rows meant for a given controller
' type, operation mode and version, and arranges what is left into one DataTable for the main menu
' and one for each main-menu item, all kept in a DataSet. The constructor reads the file into
' m_dtMenuRowsFromCSV; BuildMenu runs the filters in order, each replacing that table with a
' filtered copy built row by row in m_objTempDataTable through CopyRow, and only then builds the
' ordered tables. The nested MenuSupportedVersionsManager turns a row's version, and-up and mode
' cells into a list of MenuVersions ranges and decides whether the controller's version falls in
' one of them. The accessors look tables up by name and identify items by their english text, so
' before BuildMenu succeeds they find no tables.
Option Infer On

Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports DalnoMex
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Contain all the language 
''' </summary>
''' <remarks></remarks>
Public Class clsControllerMenu
    Implements IDisposable

    ''' <summary>
    ''' Column order here fixes the DataTable column indexes: key is column 0 and english is column
    ''' 1, which is why the accessors read Item(1) as an item's key and use a Lang value directly as
    ''' a column index. Header cells matching any of these names, case-insensitively, are treated as
    ''' language columns, and the n-th matched header fills the name at position n.
    ''' </summary>
    Private LANGUAGE_COLUMNS_NAMES As New List(Of String)({"key", "english", "spanish", "polish", "chinese", "hebrew", _
                                                            "russian", "portuguese", "japanese", "korean", "Romanian", _
                                                            "END_OF_LANGUAGE", "ALL", "Arabic", "Czech", "French", "German", "Italian"})
    ''' <summary>
    ''' Attribute columns follow the language columns in both tables. In the file they are taken by
    ''' position: the eleven columns 26 to 36 fill these names in this order, whatever their headers
    ''' say.
    ''' </summary>
    Private MENUS_ATTRIB_COLUMNS_NAMES As New List(Of String)({"menuid", "parentmenuid", "menulevel", "menuorder", _
                                                                "orderforversion", "orderformode", "controllerversion", _
                                                                "controllermode", "iconid", "andup", "controllertype"})
    ''' <summary>
    ''' Parallel to MENUS_ATTRIB_COLUMNS_NAMES: "int" makes an Integer column filled through Val,
    ''' and an empty entry makes a string column copied as read.
    ''' </summary>
    Private MENUS_ATTRIB_COLUMNS_TYPE As New List(Of String)({"int", "int", "int", "int", _
                                                       "int", "int", "", "", _
                                                       "int", "", ""})
    ''' <summary>
    ''' The member names are what the mode filters compare against the controllermode cells through
    ''' ToString, so renaming one changes which rows match.
    ''' </summary>
    Private Enum ControllerOperationMode
        P = 0
        S = 1
        BRO = 2
        BREE = 3
        PIG = 4
        ALL = 5
    End Enum

    ''' <summary>
    ''' Parsed by name from the ';'-separated andup cell, one entry per listed version. EMPTY marks
    ''' a version with no entry, and Down widens the last version to every earlier major. In the
    ''' fallback of CheckSupport, any value other than EMPTY or Down admits a higher major, while
    ''' ALL and Minor admit a higher minor.
    ''' </summary>
    Private Enum ControllerUpVersionSupport
        Major = 0
        Minor
        Revision
        ALL
        Down
        NextVersion
        Up
        EMPTY
    End Enum
    ''' <summary>
    ''' One supported range: a single major with the ordered list of minors it accepts, for one mode
    ''' text. The lists are reference types, so copies of this structure share them, and clearing
    ''' them through one copy clears them for all.
    ''' </summary>
    Private Structure MenuVersions
        Implements IDisposable

        Public Major As Integer
        Public Mode As String
        Public MenuName As String
        Public Minors As List(Of Integer)
        Public Revisions As List(Of Integer)
        ''' <summary>
        ''' Fills Minors with every integer from StartMinor to EndMinor inclusive, e.g. 2 and 5 give
        ''' 2,3,4,5; when StartMinor is greater, the list stays empty. Revisions is created empty.
        ''' </summary>
        Public Sub New(MenuName As String, Mode As String, Major As Integer, StartMinor As Integer, EndMinor As Integer)

            Me.MenuName = MenuName
            Me.Mode = Mode
            Me.Major = Major
            Minors = New List(Of Integer)
            Revisions = New List(Of Integer)
            For a As Integer = StartMinor To EndMinor
                Minors.Add(a)

            Next
            ' Ascending order is what MenuHighsetMinorSupported relies on when it reads the last
            ' element.
            Minors.Sort()
        End Sub

        Public ReadOnly Property SupportMod As String
            Get
                Return Me.Mode
            End Get
        End Property

        Public ReadOnly Property MenuMajor As Integer
            Get
                Return Me.Major
            End Get
        End Property

        ''' <summary>
        ''' Last element of the sorted Minors; an empty list makes the index -1 throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property MenuHighsetMinorSupported As Integer
            Get
                Return Me.Minors(Me.Minors.Count - 1)
            End Get
        End Property

        ''' <summary>
        ''' CurrentVersion is read as major at index 0 and minor at index 1; the revision plays no
        ''' part. A mode text of ALL, S+P or P+S, in any case, accepts every controller mode;
        ''' otherwise the two texts must be equal. Example: an entry for major 4 with minors 0..99
        ''' accepts 4.7 but not 5.0.
        ''' </summary>
        Public Function CheckVersionSupport(ByVal CurrentVersion() As Integer, ByVal Mode As String) As Boolean


            If Me.Mode <> Mode And Me.Mode.ToUpper <> "ALL" And Me.Mode.ToUpper <> "S+P" And Me.Mode.ToUpper <> "P+S" Then
                Return False
            ElseIf CurrentVersion(0) <> Me.Major Then
                Return False
            ElseIf Not Me.Minors.Contains(CurrentVersion(1)) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Empties both lists before passing them to DisposeObject; because value copies share
        ''' these lists, every copy sees them empty afterwards.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose

            Me.Minors.Clear()
            Me.Revisions.Clear()


            DisposeObject(Me.Minors)
            DisposeObject(Me.Revisions)
        End Sub
    End Structure

    ''' <summary>
    ''' Built once per menu row by GetMenuRowsByVersion. All the work happens in the constructor,
    ''' and the answer is read afterwards through IsMenuRelevenatForControllerVersion.
    ''' </summary>
    Private Class MenuSupportedVersionsManager : Implements IDisposable

        Private AllVersions() As String
        Private VersionParts() As String
        Private ControllerMajorVersion As Integer
        Private ControllerMinorVersion As Integer
        Private ControllerRevisionVersion As Integer
        Private MenuSupportedForVersion As Boolean
        Private supportedVersion As Integer
        ''' <summary>
        ''' One and-up value per listed version, index-aligned with AllVersions.
        ''' </summary>
        Private m_listenumAndUp() As ControllerUpVersionSupport
        Private m_strMenuName As String
        Private m_strModes() As String
        ''' <summary>
        ''' Every range produced by the parse, in the order the versions are listed; CheckSupport
        ''' treats the last one as the top of the listed range.
        ''' </summary>
        Private m_objListMenuVersions As New List(Of MenuVersions)
        Private m_intControlerVersion(2) As Integer
        Private m_strControllerOperationMode As String
        Private disposedValue As Boolean

        ''' <summary>
        ''' MenuVersions is the version list (e.g. "3.2;5.0"), fAndUp and Modes are ';'-separated
        ''' lists aligned with it, and ControllerVersion must hold at least three parts. The value
        ''' ALL, in any case, accepts the row at once and skips all parsing.
        ''' </summary>
        Public Sub New(MenuName As String, MenuVersions As String, ControllerVersion As Integer(), _
                       fAndUp As String, Modes As String, ControllerMode As String)

            m_strMenuName = MenuName

            If MenuVersions.ToUpper = "ALL" Then

                Me.MenuSupportedForVersion = True
            Else

                m_strModes = Modes.Split(";")
                Me.AllVersions = MenuVersions.Split(";")
                ' AndUp must run before the parse, which reads m_listenumAndUp, and the controller
                ' version and mode must be stored before CheckSupport compares them.
                Me.AndUp(fAndUp)
                m_intControlerVersion = ControllerVersion
                m_strControllerOperationMode = ControllerMode
                Me.ParseMenuAllAvailableVersion(MenuName, Me.AllVersions, m_strModes)
                Me.ControllerMajorVersion = ControllerVersion(0)
                Me.ControllerMinorVersion = ControllerVersion(1)
                Me.ControllerRevisionVersion = ControllerVersion(2)
                Me.MenuSupportedForVersion = False
                Me.CheckSupport()

            End If

        End Sub

        ''' <summary>
        ''' Sizes m_listenumAndUp to the number of versions and presets EMPTY, so a missing or short
        ''' andup cell leaves those versions without an and-up rule.
        ''' </summary>
        Private Sub AndUp(AndUpDef As String)

            Dim andUpArray() As String

            ReDim m_listenumAndUp(Me.AllVersions.Length - 1)
            For a As Integer = 0 To m_listenumAndUp.Length - 1
                m_listenumAndUp(a) = ControllerUpVersionSupport.EMPTY
            Next

            If AndUpDef = "" Then Return

            andUpArray = AndUpDef.Split(";")

            Try

                For a As Integer = 0 To andUpArray.Length - 1

                    ' Enum.Parse is case-sensitive and throws on an unknown name, and an entry
                    ' beyond the number of versions throws on the index. Either way, the catch
                    ' ends the loop, keeping entries already parsed and leaving the rest EMPTY.
                    Me.m_listenumAndUp(a) = CInt([Enum].Parse(GetType(ControllerUpVersionSupport), andUpArray(a)))
                Next
            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Turns each listed major.minor into MenuVersions entries. Every version but the last
        ''' covers itself up to just before the next listed one, spreading over any majors in
        ''' between, and the last covers its own minor up to 99. Example: "3.2;5.0" with no and-up
        ''' yields 3 (2..99), 4 (0..99) and 5 (0..99).
        ''' </summary>
        Private Sub ParseMenuAllAvailableVersion(MenuName As String, AllVersions() As String, AllModes() As String)

            Dim mver As MenuVersions
            Dim nextVersion() As String
            Dim StartMinor As Integer
            Dim EndMinor As Integer
            Dim HighestMinor As Integer
            Dim b As Integer
            Dim FirstMajor As Boolean = True

            For a As Integer = 0 To AllVersions.Length - 1

                VersionParts = AllVersions(a).Split(".")

                If a + 1 < AllVersions.Length Then

                    nextVersion = AllVersions(a + 1).Split(".")
                    ' HighestMinor receives the next version's major and bounds the loop over
                    ' majors below.
                    StartMinor = CInt(VersionParts(1))
                    EndMinor = CInt(nextVersion(1))
                    HighestMinor = CInt(nextVersion(0))

                    ' With a Major and-up on this version and a higher next major, the next major
                    ' is overwritten with the current one, and FirstMajor is cleared for the rest
                    ' of the parse, so the exit check at the next major no longer fires.
                    If CInt(VersionParts(0)) < CInt(nextVersion(0)) And m_listenumAndUp(a) = ControllerUpVersionSupport.Major Then

                        nextVersion(0) = VersionParts(0)
                        FirstMajor = False
                    End If

                    ' Loops over every major from this version's to the next one's, inclusive; the
                    ' string parts convert implicitly in these comparisons.
                    For b = VersionParts(0) To HighestMinor

                        If b = nextVersion(0) Then

                            ' A next version whose minor is 0 covers its whole major from its own
                            ' entries, so the loop stops there; for "3.2;5.0" it stops at 5.
                            If nextVersion(1) = 0 And FirstMajor = True Then Exit For
                        End If

                        ' By default the range ends one minor before the next version: for
                        ' "3.2;3.6", major 3 gets minors 2..5 here, and the last version then adds
                        ' 3 with 6..99.
                        EndMinor = CInt(nextVersion(1) - 1)

                        If b > VersionParts(0) And b < nextVersion(0) Then

                            ' Majors strictly between the two listed versions accept every minor
                            ' from 0 to 99, as 4 does for "3.2;5.0".
                            EndMinor = 99

                        ElseIf EndMinor < StartMinor Then

                            ' A next minor at or below the start, as in "3.2;5.0" at major 3 where
                            ' 0-1 gives -1, would leave an empty range, so the end is widened to
                            ' 99.
                            EndMinor = 99
                        End If

                        If b <= nextVersion(0) And b > VersionParts(0) Then

                            ' Any major after this version's own starts at minor 0, and StartMinor
                            ' keeps that value for the remaining majors of this version.
                            StartMinor = 0
                        End If

                        Dim modeOfMenu As String = ""

                        ' A single ALL mode applies to every version. Otherwise there must be one
                        ' mode per version, and a mismatch throws, which GetMenuRowsByVersion
                        ' catches and then leaves the row out.
                        If AllModes.Length = 1 And AllModes(0) = "ALL" Then

                            modeOfMenu = "All"
                        Else

                            If AllModes.Length = AllVersions.Length Then

                                modeOfMenu = AllModes(a)
                            Else

                                Throw New Exception("Number of Mode do not match number of versions")
                            End If
                        End If

                        mver = New MenuVersions(MenuName, modeOfMenu, b, StartMinor, EndMinor)
                        Me.m_objListMenuVersions.Add(mver)
                    Next

                Else

                    EndMinor = 99

                    ' Down on the last version makes every major from 1 up to the one below it
                    ' fully supported, and its own major supported from minor 0 up to its listed
                    ' minor. Example: "4.3" with Down gives majors 1, 2 and 3 with 0..99, and 4
                    ' with 0..3.
                    If Me.m_listenumAndUp(AllVersions.Length - 1) = ControllerUpVersionSupport.Down Then

                        StartMinor = 0
                        EndMinor = 99
                        HighestMinor = CInt(VersionParts(0) - 1)

                        For b = 1 To HighestMinor

                            mver = New MenuVersions(MenuName, AllModes(AllModes.Length - 1), b, StartMinor, EndMinor)
                            Me.m_objListMenuVersions.Add(mver)
                        Next

                        StartMinor = 0
                        EndMinor = CInt(VersionParts(1))
                        HighestMinor = CInt(VersionParts(0))
                        ' After the loop, b equals the listed major: For leaves it one past
                        ' HighestMinor, or at 1 when the loop never ran, so this entry is for that
                        ' major.
                        mver = New MenuVersions(MenuName, AllModes(AllModes.Length - 1), b, StartMinor, EndMinor)
                        Me.m_objListMenuVersions.Add(mver)


                    Else

                        ' Without Down, the last version runs from its own minor to 99 within its
                        ' major only; higher majors are left to the fallback in CheckSupport.
                        mver = New MenuVersions(MenuName, AllModes(AllModes.Length - 1), CInt(VersionParts(0)), CInt(VersionParts(1)), EndMinor)
                        Me.m_objListMenuVersions.Add(mver)
                    End If

                End If
            Next

        End Sub

        ''' <summary>
        ''' First asks each entry in turn until one accepts the controller's version and mode. If
        ''' none does, the last entry and the last and-up value decide whether the row still applies
        ''' above the listed range.
        ''' </summary>
        Private Sub CheckSupport()

            For a As Integer = 0 To Me.m_objListMenuVersions.Count - 1

                If Me.MenuSupportedForVersion = False Then

                    Me.MenuSupportedForVersion = m_objListMenuVersions(a).CheckVersionSupport(Me.m_intControlerVersion, _
                                                                                             Me.m_strControllerOperationMode)
                End If
            Next

            If Me.MenuSupportedForVersion = False Then

                ' Contains is a substring test, so a mode text such as S+P passes for both P and
                ' S; a last entry for another mode keeps the row unsupported.
                If m_objListMenuVersions(Me.m_objListMenuVersions.Count - 1).SupportMod.Contains(Me.m_strControllerOperationMode) = False And _
                    m_objListMenuVersions(Me.m_objListMenuVersions.Count - 1).SupportMod.ToUpper <> "ALL" Then

                    Me.MenuSupportedForVersion = False

                ElseIf Me.m_intControlerVersion(0) > m_objListMenuVersions(Me.m_objListMenuVersions.Count - 1).MenuMajor And _
                        Me.m_listenumAndUp(Me.m_listenumAndUp.Length - 1) <> ControllerUpVersionSupport.EMPTY And _
                        Me.m_listenumAndUp(Me.m_listenumAndUp.Length - 1) <> ControllerUpVersionSupport.Down Then

                    ' Reached when the controller's major is above the last listed major and the
                    ' last and-up is anything but EMPTY or Down; e.g. "3.2;5.0" with andup
                    ' "EMPTY;Up" accepts 6.1.
                    Me.MenuSupportedForVersion = True
                ElseIf Me.m_intControlerVersion(1) > m_objListMenuVersions(Me.m_objListMenuVersions.Count - 1).MenuHighsetMinorSupported And _
                        (Me.m_listenumAndUp(Me.m_listenumAndUp.Length - 1) = ControllerUpVersionSupport.ALL _
                        Or Me.m_listenumAndUp(Me.m_listenumAndUp.Length - 1) = ControllerUpVersionSupport.Minor) Then

                    ' A minor above the last entry's highest minor counts only with an ALL or
                    ' Minor and-up; the major is not compared in this branch.
                    Me.MenuSupportedForVersion = True
                Else

                End If

            Else

            End If


        End Sub

        ''' <summary>
        ''' Returns the answer computed once in the constructor.
        ''' </summary>
        Public Function IsMenuRelevenatForControllerVersion() As Boolean

            Return MenuSupportedForVersion
        End Function

        ''' <summary>
        ''' The disposedValue flag makes repeated calls do nothing; the version list is emptied
        ''' after each entry is passed to DisposeObject.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not disposedValue Then

                If disposing Then

                    If Not m_objListMenuVersions Is Nothing Then

                        For a As Integer = 0 To m_objListMenuVersions.Count - 1

                            DisposeObject(m_objListMenuVersions(a))
                        Next
                        m_objListMenuVersions.Clear()

                        DisposeObject(m_objListMenuVersions)
                    End If

                    DisposeObject(m_listenumAndUp)

                    DisposeObject(m_intControlerVersion)
                End If


            End If

            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

    Private m_strFileName As String = ""
    ''' <summary>
    ''' All rows read from the file. Each filter in BuildMenu replaces this table with a filtered
    ''' copy, so after BuildMenu it holds only the rows for the controller.
    ''' </summary>
    Private m_dtMenuRowsFromCSV As New DataTable
    Private m_enumControllerOperationMode As ControllerOperationMode
    ''' <summary>
    ''' Controller version as major, minor and revision, set by BuildMenu and passed to every
    ''' MenuSupportedVersionsManager.
    ''' </summary>
    Private m_intControlerVersion(2) As Integer
    ''' <summary>
    ''' Built menus: a table named Main Menu plus one per main-menu item, named by that item's
    ''' english text.
    ''' </summary>
    Private m_dsMenuTablesHolder As New DataSet
    ''' <summary>
    ''' Scratch table that CopyRow appends to; it must keep the same column order as the source
    ''' rows, since CopyRow copies by index.
    ''' </summary>
    Private m_objTempDataTable As New DataTable
    Private m_objRow As DataRow
    Private m_enumVersionPart As ControllerUpVersionSupport
    Private m_objMenuSupportedVersions As MenuSupportedVersionsManager
    Private m_enumControllerType As ControllerType

    Private Const MAJOR = 0
    Private Const MINOR = 1
    Private Const REVISION = 2



    ''' <summary>
    ''' Reads the whole file at construction. The column templates must exist before loading, and
    ''' loading empties the column-name lists, so InitDataTemplates finds them empty afterwards.
    ''' </summary>
    Public Sub New(MenuFileName As String)

        m_strFileName = MenuFileName

        Me.InitDataTemplates()

        '' import CSV menu items
        '//////////////////////////////////////////////

        Me.LoadMenuFromCSVFile()

    End Sub

    ''' <summary>
    ''' Scans the ParentMenu table for the row whose english text equals MenuItemKey and returns its
    ''' iconid, or 0 with no match. ParentMenu must name a built table, since Tables() gives Nothing
    ''' for an unknown name.
    ''' </summary>
    Default Public ReadOnly Property MenuItemsIconID(ParentMenu As String, MenuItemKey As String) As Integer
        Get
            Dim iconID As Integer

            For a As Integer = 0 To Me.m_dsMenuTablesHolder.Tables(ParentMenu).Rows.Count - 1

                If Me.m_dsMenuTablesHolder.Tables(ParentMenu).Rows(a).Item("english") = MenuItemKey Then

                    iconID = Me.m_dsMenuTablesHolder.Tables(ParentMenu).Rows(a).Item("iconid")
                    Exit For
                End If
            Next

            Return iconID
        End Get
    End Property

    Public ReadOnly Property MainMenuFirstItemKey() As String
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains("Main Menu") Then

                ' Column 1 is english, which serves as the item key; an empty Main Menu table
                ' makes Rows(0) throw.
                Return Me.m_dsMenuTablesHolder.Tables("Main Menu").Rows(0).Item(1)
            Else

                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property MainMenuFirstItemName(RequestedLangauge As Lang) As String
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains("Main Menu") Then

                ' The Lang value is used as a column index, so each Lang value must equal the
                ' position of its language in LANGUAGE_COLUMNS_NAMES.
                Return Me.m_dsMenuTablesHolder.Tables("Main Menu").Rows(0).Item(RequestedLangauge)
            Else

                Return String.Empty
            End If
        End Get

    End Property

    Public ReadOnly Property MenuItemKey(MenuKeyName As String, ItemIndex As Byte) As String
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains(MenuKeyName) Then

                Return Me.m_dsMenuTablesHolder.Tables(MenuKeyName).Rows(ItemIndex).Item(1)
            Else

                Return String.Empty
            End If

        End Get

    End Property

    Public ReadOnly Property NumberOfMenuItems(ByVal MenuKeyName As String) As Byte

        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains(MenuKeyName) Then

                ' CByte throws OverflowException above 255 rows; an unknown menu returns Nothing,
                ' which is 0 as a Byte.
                Return CByte(Me.m_dsMenuTablesHolder.Tables(MenuKeyName).Rows.Count)
            Else

                Return Nothing
            End If
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Public ReadOnly Property MainMenuItemName(ItemIndex As Byte, RequestedLangauge As Lang) As String
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains("Main Menu") Then

                Return Me.m_dsMenuTablesHolder.Tables("Main Menu").Rows(ItemIndex).Item(RequestedLangauge)
            Else

                Return String.Empty
            End If

        End Get

    End Property

    Public ReadOnly Property MainMenuItemKey(ItemIndex As Byte) As String
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains("Main Menu") Then

                Return Me.m_dsMenuTablesHolder.Tables("Main Menu").Rows(ItemIndex).Item(1)
            Else

                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property MenuItemKeyExist(MenuKeyName As String, MenuItemKey As String) As Boolean
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains(MenuKeyName) Then

                ' Single quotes are doubled so the key can sit inside the filter's string literal.
                Return Me.m_dsMenuTablesHolder.Tables(MenuKeyName).Select("english = '" & Replace(MenuItemKey, "'", "''") & "'").Length > 0
            Else

                Return False
            End If

        End Get
    End Property
    Public ReadOnly Property MenuItemName(MenuKeyName As String, ItemIndex As Byte, RequestedLangauge As Lang) As String
        Get
            If Me.m_dsMenuTablesHolder.Tables.Contains(MenuKeyName) Then

                Return Me.m_dsMenuTablesHolder.Tables(MenuKeyName).Rows(ItemIndex).Item(RequestedLangauge)
            Else

                Return String.Empty
            End If

        End Get

    End Property

    ''' <summary>
    ''' Falls back to the english text when the requested language cell is empty. A missing table,
    ''' or an existing table without the key, both return an empty string.
    ''' </summary>
    Public ReadOnly Property MenuItemName(MenuKeyName As String, MenuItemKey As String, RequestedLangauge As Lang) As String
        Get
            Dim itemName As String = ""
            Dim foundrow As DataRow

            If Me.m_dsMenuTablesHolder.Tables.Contains(MenuKeyName) Then

                If Me.m_dsMenuTablesHolder.Tables(MenuKeyName).Select("english = '" & Replace(MenuItemKey, "'", "''") & "'").Length > 0 Then

                    foundrow = Me.m_dsMenuTablesHolder.Tables(MenuKeyName).Select("english = '" & Replace(MenuItemKey, "'", "''") & "'")(0)

                    itemName = foundrow.Item(1)

                    If foundrow(RequestedLangauge) <> "" Then

                        itemName = foundrow.Item(RequestedLangauge)
                    End If

                    DisposeObject(foundrow)

                    Return itemName
                End If

            Else

                Return String.Empty
            End If

            Return String.Empty

        End Get
    End Property

    '*************************************************************************************************
    '* Description: Templates of tables that will host the menu rows from the CSV file
    '*************************************************************************************************
    Private Sub InitDataTemplates(Optional InitTempObjOnly As Boolean = False)

        ' Both tables get the same columns in the same order, language names first and then
        ' attributes, and CopyRow depends on that order.
        For a As Integer = 0 To Me.LANGUAGE_COLUMNS_NAMES.Count - 1

            If InitTempObjOnly = False Then m_dtMenuRowsFromCSV.Columns.Add(LANGUAGE_COLUMNS_NAMES(a))
            m_objTempDataTable.Columns.Add(Me.LANGUAGE_COLUMNS_NAMES(a))
        Next

        For a As Integer = 0 To Me.MENUS_ATTRIB_COLUMNS_NAMES.Count - 1
            If Me.MENUS_ATTRIB_COLUMNS_TYPE(a) = "" Then

                If InitTempObjOnly = False Then m_objTempDataTable.Columns.Add(Me.MENUS_ATTRIB_COLUMNS_NAMES(a))

                m_dtMenuRowsFromCSV.Columns.Add(Me.MENUS_ATTRIB_COLUMNS_NAMES(a))
            Else

                ' a is the Integer loop counter, so a.GetType makes these columns Integer-typed.
                If InitTempObjOnly = False Then m_dtMenuRowsFromCSV.Columns.Add(Me.MENUS_ATTRIB_COLUMNS_NAMES(a), a.GetType)
                m_objTempDataTable.Columns.Add(Me.MENUS_ATTRIB_COLUMNS_NAMES(a), a.GetType)
            End If

        Next

    End Sub

    '*************************************************************************************************
    '* Description: Load the CSV file with all languages 
    '*************************************************************************************************
    Private Sub LoadMenuFromCSVFile()


        ' Reads the header to map file columns to table columns, then adds one row per data line
        ' whose first field contains Menu_Item, until a line starting with END_OF_MENU_ITEMS or
        ' the end of the file. Errors on a line or a cell are written to Debug and skipped, so a
        ' bad line loses only that line or cell.
        Dim currentLine() As String
        Dim FileExist As Boolean
        Dim delimiter As String = ","
        Dim FoundEndOfFile As Boolean = False
        Dim ActionOnLanguagageColumns(LANGUAGE_COLUMNS_NAMES.Count - 1) As Integer
        Dim ActionOnRequiredAtttibuteColumns(MENUS_ATTRIB_COLUMNS_NAMES.Count - 1) As Integer
        Dim firstLine As Boolean = True
        Dim encode As System.Text.Encoding = Text.Encoding.Default
        ' Opened only to check the encoding and closed right away. The file must exist here, since
        ' this open comes before the FileExists check and outside the Try.
        Dim fs As New FileStream(m_strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)

        If fs.CanSeek Then

            encode = Me.SetFileEncoding(fs)
        End If
        fs.Close()

        Using csvParser As New TextFieldParser(m_strFileName, encode)

            csvParser.SetDelimiters(New String() {delimiter})
            currentLine = csvParser.ReadFields
            ' A first line that splits into a single field with commas is taken as tab-delimited.
            If currentLine.Length = 1 Then delimiter = vbTab
        End Using

        Dim languageColumnCount As Integer
        Dim menuColumnCount As Integer

        Try
            FileExist = My.Computer.FileSystem.FileExists(m_strFileName)
            If FileExist Then
                Using csvParser As New TextFieldParser(m_strFileName, encode)
                    csvParser.SetDelimiters(New String() {delimiter})
                    m_dtMenuRowsFromCSV.Clear()

                    While Not csvParser.EndOfData

                        Try
                            currentLine = csvParser.ReadFields

                            ' Reading stops at the marker line; anything after it is ignored.
                            If currentLine(0) = "END_OF_MENU_ITEMS" Then

                                FoundEndOfFile = True
                                Exit While
                            End If

                            If firstLine = True Then

                                If currentLine.Length = 1 Then

                                    ' Shows a message and returns without loading any row;
                                    ' FreeListObject at the end is then skipped.
                                    MessageBox.Show("There is a delimiter problem in the file")
                                    Return
                                End If

                                ' Column 0 holds the key and is skipped. Matching language headers
                                ' are recorded in file order, so the file must list languages in
                                ' the same order as LANGUAGE_COLUMNS_NAMES.
                                For b As Integer = 1 To currentLine.Length - 1
                                    If Me.LANGUAGE_COLUMNS_NAMES.Select(Function(x)
                                                                            Return x.ToLower
                                                                        End Function).Contains(currentLine(b).ToLower) Then

                                        ActionOnLanguagageColumns(languageColumnCount) = b
                                        languageColumnCount += 1
                                    End If
                                    ' Attribute columns are found by position, not by header.
                                    If b >= 26 And b <= 36 Then

                                        ActionOnRequiredAtttibuteColumns(menuColumnCount) = b
                                        menuColumnCount += 1
                                    End If

                                Next
                                firstLine = False
                            Else
                                If currentLine(0).Contains("Menu_Item") Then

                                    Dim row As DataRow = m_dtMenuRowsFromCSV.NewRow
                                    Try
                                        row.Item("KEY") = currentLine(0)

                                        For a As Integer = 1 To ActionOnLanguagageColumns.Length - 1
                                            ' Name a takes the (a-1)-th matched file column, so
                                            ' the first matched header fills english. Slots never
                                            ' matched keep 0 and so copy column 0, the key.
                                            row.Item(LANGUAGE_COLUMNS_NAMES(a)) = currentLine(ActionOnLanguagageColumns(a - 1))
                                        Next
                                    Catch ex As Exception
                                        Debug.WriteLine(ex.ToString)
                                    End Try

                                    For a As Integer = 0 To ActionOnRequiredAtttibuteColumns.Length - 1
                                        Try
                                            If Me.MENUS_ATTRIB_COLUMNS_TYPE(a) = "" Then

                                                ' Without a controllertype column, the row gets ALL,
                                                ' which the controller-type filter always admits.
                                                If Me.MENUS_ATTRIB_COLUMNS_NAMES(a) = "controllertype" And ActionOnRequiredAtttibuteColumns(a) = 0 Then
                                                    row.Item(Me.MENUS_ATTRIB_COLUMNS_NAMES(a)) = "ALL"
                                                Else
                                                    row.Item(Me.MENUS_ATTRIB_COLUMNS_NAMES(a)) = currentLine(ActionOnRequiredAtttibuteColumns(a))
                                                End If

                                            Else

                                                ' Val turns an empty or non-numeric cell into 0 and
                                                ' reads leading digits, e.g. "12abc" gives 12.
                                                row.Item(Me.MENUS_ATTRIB_COLUMNS_NAMES(a)) = Val(currentLine(ActionOnRequiredAtttibuteColumns(a)))
                                            End If
                                        Catch ex As Exception
                                            Debug.WriteLine(ex.ToString)
                                        End Try
                                    Next

                                    m_dtMenuRowsFromCSV.Rows.Add(row)
                                    DisposeObject(row)
                                End If
                            End If
                        Catch ex As Exception
                            Debug.WriteLine(ex.ToString)
                        End Try

                    End While

                End Using
            Else

            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try

        Me.FreeListObject()

    End Sub

    ''' <summary>
    ''' Reads up to four bytes from the start and returns Encoding.Unicode when they match any of
    ''' four fixed byte signatures, otherwise Encoding.Default. Bytes not read stay 0.
    ''' </summary>
    Private Function SetFileEncoding(file As FileStream) As Text.Encoding

        Dim encode As System.Text.Encoding = Text.Encoding.Default
        Dim by(4) As Byte
        file.Read(by, 0, 4)
        If (by(0) = 239 And by(1) = 187 And by(2) = 191) Or (by(0) = 255 And by(1) = 254) Or (by(0) = 254 And by(1) = 255) Or (by(0) = 0 And by(1) = 0 And by(2) = 254 And by(3) = 255) Then
            encode = Text.Encoding.Unicode
        End If

        Return encode
    End Function
    ''' <summary>
    ''' Derives the operation mode from m_enumControllerType, which BuildMenu sets first. Only the
    ''' group ending in GILA_BEND To WILCOX reads ControllerMode (STANDARD or PRECISION). Unlisted
    ''' types or other strings leave the previous value, which on a new instance is P, the enum's 0
    ''' value.
    ''' </summary>
    Private Sub SetControllerActiveOperationMode(ByVal ControllerMode As String)

        Select Case m_enumControllerType

            Case ControllerType.W,
                ControllerType.M,
                ControllerType.DR_TABBY,
                ControllerType.CATERPILLAR

                m_enumControllerOperationMode = ControllerOperationMode.BRO

            Case ControllerType.BUMBLEBEE,
                ControllerType.LUNA_10S

                m_enumControllerOperationMode = ControllerOperationMode.BREE

            Case ControllerType.PIGLET,
                ControllerType.RIGHT_VERSION

                m_enumControllerOperationMode = ControllerOperationMode.PIG

            Case ControllerType.APOLLO
                m_enumControllerOperationMode = ControllerOperationMode.BREE

            Case ControllerType.APOLLO_V1
                m_enumControllerOperationMode = ControllerOperationMode.BRO

            ' The range covers every ControllerType whose numeric value lies between those two
            ' members.
            Case ControllerType.DAPHNE_PIG1,
                 ControllerType.PIGLET_AS_DAPNE,
                 ControllerType.ANTONELLI,
                 ControllerType.GILA_BEND To ControllerType.WILCOX

                Select Case ControllerMode

                    Case "STANDARD"

                        m_enumControllerOperationMode = ControllerOperationMode.S

                    Case "PRECISION"

                        m_enumControllerOperationMode = ControllerOperationMode.P

                End Select

        End Select


    End Sub

    ''' <summary>
    ''' Copies by column index into a new row of m_objTempDataTable, so inputRow needs at least as
    ''' many columns in the same order.
    ''' </summary>
    Private Sub CopyRow(inputRow As DataRow)

        m_objRow = m_objTempDataTable.NewRow

        For a As Integer = 0 To m_objTempDataTable.Columns.Count - 1

            m_objRow(a) = inputRow(a)
        Next

        m_objTempDataTable.Rows.Add(m_objRow)
        DisposeObject(m_objRow)

    End Sub

    ''' <summary>
    ''' Keeps rows whose controllertype is ALL or contains the type number; when nothing matches,
    ''' the table is left as it was, unfiltered.
    ''' </summary>
    Private Sub FilterTheMenuRowsByControllerType()

        Dim MenuRowsByControllerType() As DataRow
        Dim MenuRowsFiltered As New List(Of DataRow)
        Dim RowCount As Integer = 0

        GetMenuRowsByControllerType(MenuRowsByControllerType)

        If MenuRowsByControllerType.Length > 0 Then

            m_objTempDataTable.Clear()

            For Each row As DataRow In MenuRowsByControllerType
                Try
                    CopyRow(row)
                    DisposeObject(row)

                Catch ex As Exception

                End Try

            Next
            Array.Clear(MenuRowsByControllerType, 0, MenuRowsByControllerType.Length)
            DisposeObject(MenuRowsByControllerType)
            m_dtMenuRowsFromCSV.Clear()
            DisposeObject(m_dtMenuRowsFromCSV)
            ' The filtered rows become the working table as a copy; m_objTempDataTable keeps its
            ' rows until GetMenuRowsByVersion clears them.
            m_dtMenuRowsFromCSV = m_objTempDataTable.Copy
        Else

        End If

    End Sub
    ''' <summary>
    ''' Mode filtering comes before version filtering: the mode filter chooses the rows the version
    ''' check examines, and only rows passing both are kept.
    ''' </summary>
    Private Sub FilterTheMenuRowsByModeAndVersionOfController()

        Dim MenuRows() As DataRow

        ' start by removing menu items that are not target to the controller's mode
        '//////////////////////////////////////////////////////////////////////////
        GetMenuRowsByMode(MenuRows)
        ' end by removing menu items that are not target to the controller's Version
        '//////////////////////////////////////////////////////////////////////////
        GetMenuRowsByVersion(MenuRows)

        Array.Clear(MenuRows, 0, MenuRows.Length)
        DisposeObject(MenuRows)

    End Sub


    Private Sub GetMenuRowsByControllerType(ByRef MenuRows() As DataRow)

        Dim strReturn As String = "controllertype='ALL'"

        If Not (m_enumControllerType = ControllerType.NONE) Then

            ' The type goes in as its integer; LIKE also admits cells that list several types,
            ' such as '3;7' for a type with value 3.
            strReturn = strReturn & " or controllertype='" & CInt(m_enumControllerType) _
                & "' or controllertype LIKE '%" & CInt(m_enumControllerType) & "%'"
        Else
            strReturn = strReturn & " or controllertype=''"
        End If


        MenuRows = m_dtMenuRowsFromCSV.Select(strReturn)

    End Sub

    Private Sub GetMenuRowsByMode(ByRef MenuRows() As DataRow)

        Dim strReturn As String = "controllermode='ALL'"

        ' Select the ControllerMode by giving either standard  or BRO or BREE mode
        '//////////////////////////////////////////////////////////////////////////
        If m_enumControllerOperationMode <> ControllerOperationMode.ALL Then

            ' LIKE finds the name anywhere in the cell, which also catches longer names;
            ' ModeCellHasMode below narrows this to whole entries.
            strReturn = strReturn & " or controllermode='" & m_enumControllerOperationMode.ToString _
                & "' or controllermode LIKE '%" & m_enumControllerOperationMode.ToString & "%'"
        Else
            strReturn = strReturn & " or controllermode=''"
        End If


        MenuRows = m_dtMenuRowsFromCSV.Select(strReturn)

        If m_enumControllerOperationMode <> ControllerOperationMode.ALL Then
            ' Example: for P, LIKE admits PIG and S+P, and this check keeps only S+P.
            MenuRows = MenuRows.Where(Function(r) ModeCellHasMode(r.Item("controllermode").ToString, m_enumControllerOperationMode.ToString)).ToArray
        End If

    End Sub

    ''' <summary>
    ''' ALL, in any case, matches; otherwise the cell is split on + and ;, and a trimmed part must
    ''' equal the mode, ignoring case.
    ''' </summary>
    Private Function ModeCellHasMode(ModeCell As String, Mode As String) As Boolean

        If ModeCell.ToUpper = "ALL" Then Return True
        For Each part As String In ModeCell.Split(New Char() {"+"c, ";"c})
            If part.Trim.ToUpper = Mode.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rows the manager rejects are dropped, and so are rows whose manager throws, for example when
    ''' modes and versions do not pair up. The result replaces m_dtMenuRowsFromCSV even when no row
    ''' survives.
    ''' </summary>
    Private Sub GetMenuRowsByVersion(MenuRows() As DataRow)


        Dim MenuRowsFiltered As New List(Of DataRow)
        Dim RowCount As Integer = 0

        m_objTempDataTable.Clear()

        For Each row As DataRow In MenuRows

            Try
                ' row.Item(1) is the english text, used only as the menu name stored in
                ' MenuVersions.
                m_objMenuSupportedVersions = New MenuSupportedVersionsManager(row.Item(1), _
                                                                               row.Item("controllerversion"), _
                                                                               m_intControlerVersion, _
                                                                               row.Item("andup"), _
                                                                               row.Item("ControllerMode"), _
                                                                               m_enumControllerOperationMode.ToString)


                If m_objMenuSupportedVersions.IsMenuRelevenatForControllerVersion Then

                    CopyRow(row)
                    DisposeObject(row)
                End If
            Catch ex As Exception

            End Try


        Next
        Array.Clear(MenuRows, 0, MenuRows.Length)

        DisposeObject(MenuRows)

        m_dtMenuRowsFromCSV.Clear()
        DisposeObject(m_dtMenuRowsFromCSV)
        m_dtMenuRowsFromCSV = m_objTempDataTable.Copy
        m_objTempDataTable.Clear()

    End Sub

    ''' <summary>
    ''' orderformode wins when it is nonzero, then orderforversion; menuorder is used only when both
    ''' are 0.
    ''' </summary>
    Private Sub SetItemOrderInMenu(ByRef OrderedMenu As SortedList, MenuItem As DataRow)

        Dim itemOrder As Integer = MenuItem.Item("menuorder")

        ' Get the value for full english translation to key first
        '//////////////////////////////////////////////////////////
        If MenuItem.Item("orderformode") <> 0 Then

            itemOrder = MenuItem.Item("orderformode")
        ElseIf MenuItem.Item("orderforversion") <> 0 Then

            itemOrder = MenuItem.Item("orderforversion")

        End If

        AddSubMenuItem(OrderedMenu, itemOrder, MenuItem.Item("MenuID"))

    End Sub

    ''' <summary>
    ''' Main-menu rows are those with parentmenuid 0, ordered by menuorder; the table is named Main
    ''' Menu so the accessors can find it.
    ''' </summary>
    Private Sub BuildMainMenuTable()

        Dim MenuRows() As DataRow
        Dim MainMenuOrder As New SortedList
        Try
            MenuRows = m_dtMenuRowsFromCSV.Select("parentmenuid='0'", "menuorder")
        Catch ex As Exception

        End Try

        If m_objTempDataTable Is Nothing Then

            m_objTempDataTable = New DataTable
        End If

        m_objTempDataTable.TableName = "Main Menu"

        For Each row As DataRow In MenuRows

            ' SortedList rejects a repeated key, so two main items with the same menuorder throw
            ' and BuildMenu returns False.
            MainMenuOrder.Add(Val(row.Item("MenuOrder")), row.Item("MenuID"))
        Next

        m_objTempDataTable.Clear()

        For a As Integer = 0 To MainMenuOrder.Count - 1

            MenuRows = m_dtMenuRowsFromCSV.Select("MenuID='" & MainMenuOrder.GetByIndex(a) & "'")

            For Each row As DataRow In MenuRows

                CopyRow(row)
                DisposeObject(row)
            Next
            Array.Clear(MenuRows, 0, MenuRows.Length)
            DisposeObject(MenuRows)

        Next

        MainMenuOrder.Clear()
        DisposeObject(MainMenuOrder)

        ' Copy keeps the table name; the working table itself is then reused for the sub-menus.
        Me.m_dsMenuTablesHolder.Tables.Add(m_objTempDataTable.Copy)
        m_objTempDataTable.Clear()

        DisposeObject(m_objTempDataTable)

    End Sub
    ''' <summary>
    ''' Builds the table for one main item: its children, whose ParentMenuID equals the item's
    ''' MenuID, in the order from SetItemOrderInMenu, under the item's english text.
    ''' </summary>
    Private Sub BuildMenuTable(ParentMenu As Integer, ParentMenuName As String)

        Dim MenuRows() As DataRow
        MenuRows = m_dtMenuRowsFromCSV.Select("ParentMenuID='" & ParentMenu & "'", "MenuOrder")
        Dim MenuOrder As New SortedList

        For Each row As DataRow In MenuRows
            SetItemOrderInMenu(MenuOrder, row)
            DisposeObject(row)
        Next

        ' Clone gives the same schema with no rows, matching CopyRow's by-index copy.
        m_objTempDataTable = m_dtMenuRowsFromCSV.Clone

        m_objTempDataTable.TableName = ParentMenuName

        For a As Integer = 0 To MenuOrder.Count - 1

            MenuRows = m_dtMenuRowsFromCSV.Select("MenuID='" & MenuOrder.GetByIndex(a) & "'")

            For Each row As DataRow In MenuRows

                CopyRow(row)
                DisposeObject(row)

            Next
            Array.Clear(MenuRows, 0, MenuRows.Length)
            DisposeObject(MenuRows)

        Next
        Try

            MenuOrder.Clear()
            DisposeObject(MenuOrder)

            ' Adding a second table with the same name throws; the catch only logs, so that
            ' sub-menu is left out.
            Me.m_dsMenuTablesHolder.Tables.Add(Me.m_objTempDataTable.Copy)
            m_objTempDataTable.Clear()

            DisposeObject(m_objTempDataTable)
        Catch ex As Exception
            Debug.WriteLine("ERROR IN BuildMenuTable: " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Inserts MenuItemID at MenuItemIKey and pushes the run of consecutive taken keys up by one.
    ''' Example: with 2:A, 3:B and 5:C, inserting X at 2 gives 2:X, 3:A, 4:B, 5:C.
    ''' </summary>
    Private Sub AddSubMenuItem(ByRef SortList As SortedList, _
                                   MenuItemIKey As Integer, ByVal MenuItemID As Object)

        Dim keyValue As New List(Of String)
        Dim Keys As New List(Of Integer)
        Dim currentKey As Integer = MenuItemIKey

        ' if the newly added sub-menu exist in the sub menu list then move the other sub menu 
        ' items one position down and save their keys in aList and append them to the list after
        '////////////////////////////////////////////////////////////////////////////////////////
        Do While SortList.ContainsKey(currentKey)

            Keys.Add(currentKey + 1)
            keyValue.Add(SortList.Item(currentKey))
            SortList.Remove(currentKey)

            currentKey += 1
        Loop

        ' add the new sub-menu key and value
        '////////////////////////////////////////////////////////////////////////////////////////
        SortList.Add(MenuItemIKey, MenuItemID)

        ' append the sub menu items with their new keys
        '////////////////////////////////////////////////////////////////////////////////////////
        For a As Integer = 0 To Keys.Count - 1

            SortList.Add(Keys(a), keyValue(a))
        Next

        keyValue.Clear()
        Keys.Clear()

        DisposeObject(keyValue)
        DisposeObject(Keys)

    End Sub
    '*************************************************************************************************
    '* Description: This function is the only function that need be called to get the controller menu 
    '*              ready for display.
    '*          
    '*              After reading all the menu items from the CSV file this function will start by 
    '*              removing all menu rows that is not applicable for the controller ControllerMode Standard, 
    '*              BRO or BREE. Then all is start creating tables (DataTable) foreach main menu item
    '*              all that tables will hold items ordered according to parameter in the file that 
    '*              refer to the controller's Version.
    '*************************************************************************************************
    Public Function BuildMenu(ControllerType As ControllerType, controllerVersion() As Integer, ControllerMode As String) As Boolean

        Try
            ' Order matters: the type filter runs first, the mode must be derived from the type
            ' before the mode and version filters, and the tables are built only from what
            ' remains. The filters replace the loaded rows, and a second call would add a second
            ' Main Menu table, which throws and returns False.
            m_intControlerVersion = controllerVersion

            ' get current controller type
            m_enumControllerType = ControllerType

            ' first stage:
            ' filter all menu rows that not belong to the controller type
            '/// /////////////////////////////////////////////////////////
            FilterTheMenuRowsByControllerType()

            ' get current controller operational ControllerMode
            ' STANDARD | BRO | BREE
            '///////////////////////////////////////////////////
            SetControllerActiveOperationMode(ControllerMode)

            ' Start by removing menu items that are not target to the controller's mode
            '////////////////////////////////////////////////////////////////////////
            FilterTheMenuRowsByModeAndVersionOfController()

            BuildMainMenuTable()

            ' get all submenu rows and asign them to menu table
            '///////////////////////////////////////////////////
            For Each row As DataRow In m_dsMenuTablesHolder.Tables("Main Menu").Rows

                ' Each main item's sub-menu table is selected by its MenuID and named by its
                ' english text.
                BuildMenuTable(row.Item("MenuID"), row.Item("english"))
                DisposeObject(row)

            Next

            ' free memory
            DisposeObject(m_objTempDataTable)

            Return True
        Catch ex As Exception
            ' Any exception that escapes the steps, such as a repeated main-menu order, ends the
            ' build and reports False, leaving whatever tables were already added.
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Each argument is a two-element string array: the table name, then the english text of the
    ''' item to take out. A table that does not exist is skipped, but an unknown item in an existing
    ''' table makes Select(...)(0) throw.
    ''' </summary>
    Public Sub RemoveMenus(ParamArray MenusDefinition() As Object)

        Dim MenuDef(1) As String
        Dim langauge As Lang = Lang.english
        Dim MenuName As New List(Of String)
        Dim SubMenuName As String
        Dim SubMenuKey As String
        Dim subMenuRow As DataRow

        For a As Integer = 0 To MenusDefinition.Length - 1
            ' delete item from menu
            If MenusDefinition(a).Length > 0 Then

                MenuDef = MenusDefinition(a)
                SubMenuName = MenuDef(0)
                SubMenuKey = MenuDef(1)

                If Me.m_dsMenuTablesHolder.Tables.Contains(SubMenuName) Then

                    subMenuRow = m_dsMenuTablesHolder.Tables(SubMenuName).Select("english = '" & Replace(SubMenuKey, "'", "''") & "'")(0)

                    m_dsMenuTablesHolder.Tables(SubMenuName).Rows.Remove(subMenuRow)

                    DisposeObject(subMenuRow)
                End If

            End If
        Next

    End Sub

    Public Sub AddMenus(ParamArray MenusDefinition() As Object)

        Dim MenuDef(1) As String
        Dim langauge As Lang = Lang.english
        Dim MenuName As New List(Of String)
        Dim SubMenuName As String
        Dim SubMenuKey As String
        Dim subMenuRow As DataRow

        For a As Integer = 0 To MenusDefinition.Length - 1
            ' delete item from menu
            If MenusDefinition(a).Length > 0 Then

                MenuDef = MenusDefinition(a)
                SubMenuName = MenuDef(0)
                SubMenuKey = MenuDef(1)

                If Me.m_dsMenuTablesHolder.Tables.Contains(SubMenuName) Then

                    subMenuRow = m_dsMenuTablesHolder.Tables(SubMenuName).Select("english = '" & Replace(SubMenuKey, "'", "''") & "'")(0)
                    m_dsMenuTablesHolder.Tables(SubMenuName).Rows.Remove(subMenuRow)

                    DisposeObject(subMenuRow)
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Items is appended to, not cleared.
    ''' </summary>
    Public Sub MainMenuItemsList(ByRef Items As List(Of String), LanguageIndex As Integer)

        MenuItemsList(Items, "Main Menu", LanguageIndex)

    End Sub

    ''' <summary>
    ''' LanguageIndex is a column index, and an empty cell falls back to the english column. An
    ''' unknown ParentMenu adds nothing.
    ''' </summary>
    Public Sub MenuItemsList(ByRef Items As List(Of String), ParentMenu As String, LanguageIndex As Integer)

        Dim currentMenuItem As String
        Dim langauge As Lang = Lang.english

        If Me.m_dsMenuTablesHolder.Tables.Contains(ParentMenu) Then

            For a As Integer = 0 To m_dsMenuTablesHolder.Tables(ParentMenu).Rows.Count - 1
                currentMenuItem = m_dsMenuTablesHolder.Tables(ParentMenu).Rows(a).Item(LanguageIndex)

                If currentMenuItem = "" Then

                    currentMenuItem = m_dsMenuTablesHolder.Tables(ParentMenu).Rows(a).Item(langauge)
                End If

                Items.Add(currentMenuItem)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Empties the column-name lists that InitDataTemplates and the loader need; called after
    ''' loading and again on Dispose.
    ''' </summary>
    Private Sub FreeListObject()

        If Not LANGUAGE_COLUMNS_NAMES Is Nothing Then LANGUAGE_COLUMNS_NAMES.Clear()
        If Not MENUS_ATTRIB_COLUMNS_NAMES Is Nothing Then MENUS_ATTRIB_COLUMNS_NAMES.Clear()
        If Not MENUS_ATTRIB_COLUMNS_TYPE Is Nothing Then MENUS_ATTRIB_COLUMNS_TYPE.Clear()

        DisposeObject(LANGUAGE_COLUMNS_NAMES)
        DisposeObject(MENUS_ATTRIB_COLUMNS_NAMES)
        DisposeObject(MENUS_ATTRIB_COLUMNS_TYPE)

    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeated calls do nothing; each built table is cleared before being
        ' passed to DisposeObject.
        If Not Me.disposedValue Then
            If disposing Then

                Me.FreeListObject()

                If Not m_dsMenuTablesHolder Is Nothing Then

                    For a As Integer = 0 To Me.m_dsMenuTablesHolder.Tables.Count - 1

                        m_dsMenuTablesHolder.Tables(a).Clear()
                        DisposeObject(m_dsMenuTablesHolder.Tables(a))
                    Next
                    DisposeObject(m_dsMenuTablesHolder)
                End If
            End If

        End If
        Me.disposedValue = True
    End Sub

End Class
