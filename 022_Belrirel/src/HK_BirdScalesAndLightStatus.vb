' Builds two read-only status tables for the hot-key display. HK_BirdScales has no data of its
' own. Its ReadData reads the hot-key flag table, unpacks it and sends it back, then reads the
' hot-key, main-screen and scale-setting tables. ScaleGeneralSetting then decides between a
' single-scale and a multi-scale layout filled from HotKeys. HK_LightStatus reads the relay
' layout, main-screen and analog-output tables before its own light records and merges them into
' one row per light. In both classes InitializeTable must run first, since it binds the related
' tables by type name.
Imports SolnoLio
Imports DalnoMex

''' <summary>
''' The grid has nine rows by five columns. Row 0 heads scale rows 1 to 3 and row 6 heads feed-bin
''' rows 7 and 8. Columns 1 to 4 take Bird_Avg, Bird_Ref, Bird_Last and Bird_Count.
''' </summary>
Public Class HK_BirdScales
    Inherits cPlatinumTable

    Private m_objHotKeyFlag As HotKeyFlag
    Private m_objHotKeys As HotKeys
    Private m_objGeneralSet As ScaleGeneralSetting
    Private m_objMainScreen As MainScreen
    ''' <summary>
    ''' SetForm can replace this form, and DisplayDownGrid looks up Label2 among its controls.
    ''' </summary>
    Private hot_key_form As New Form
    Private lbl As New Label
    Private grid As New DataGridView
    Private doggrid As New DataGridView


    Sub New()
        MyBase.New()
        Me._ShowColumnsHeader = False
    End Sub
    Public Property SetForm() As Form
        Get
            Return hot_key_form
        End Get
        Set(ByVal value As Form)
            hot_key_form = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim tmp_objects As List(Of Object)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        tmp_objects = Me._RelatedObjects
        For i As Integer = 0 To tmp_objects.Count - 1
            Select Case tmp_objects.Item(i).GetType().Name
                Case "HotKeyFlag" : m_objHotKeyFlag = tmp_objects.Item(i)
                Case "HotKeys" : m_objHotKeys = tmp_objects.Item(i)
                Case "ScaleGeneralSetting" : m_objGeneralSet = tmp_objects.Item(i)
                Case "MainScreen" : m_objMainScreen = tmp_objects.Item(i)
                Case Else
            End Select
        Next
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' The flag table is read, unpacked and transmitted at offset 0 before the display tables
        ' are read. False is returned as soon as a read fails.
        m_objHotKeyFlag.flag = 1
        If Not m_objHotKeyFlag.ReadData(Primary, offset) Then Return False
        m_objHotKeyFlag.CopyData(DataDirection.BufferToStructure)
        m_objHotKeyFlag.TransmitData(Primary, 0)
        If Not m_objHotKeys.ReadData(Primary, offset) Then Return False
        If Not m_objMainScreen.ReadData(Primary, offset) Then Return False
        If Not m_objGeneralSet.ReadData(Primary, offset) Then Return False
        Return True
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' HotKeyFlag is left out because ReadData has already unpacked it.
        m_objHotKeys.CopyData(data_direction)
        m_objGeneralSet.CopyData(data_direction)
        m_objMainScreen.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        If m_objGeneralSet.ScaleMode = ScaleMode.Single Then
            dg_display.TheDataGrid(0, 0).Value = Language("PPE_HK_Bird_Scales")
        Else
            dg_display.TheDataGrid(0, 0).Value = ""
        End If

        dg_display.TheDataGrid(1, 0).Value = Language("PPE_HK_Bird_Scales0")
        dg_display.TheDataGrid(2, 0).Value = Language("PPE_HK_Bird_Scales1")
        dg_display.TheDataGrid(3, 0).Value = Language("PPE_HK_Bird_Scales2")
        dg_display.TheDataGrid(4, 0).Value = Language("PPE_HK_Bird_Scales3")
        dg_display.TheDataGrid(0, 6).Value = Language("PPE_HK_Bird_Scales5")
        dg_display.TheDataGrid(1, 6).Value = Language("PPE_HK_Bird_Scales6")
        dg_display.TheDataGrid(2, 6).Value = Language("PPE_HK_Bird_Scales7")
        dg_display.TheDataGrid(3, 6).Value = Language("PPE_HK_Bird_Scales8")
        dg_display.TheDataGrid(4, 6).Value = Language("PPE_HK_Bird_Scales9")
        ' Rows 0 and 6 act as section headers, colored blue with white text in every column.
        dg_display.RowColor(0) = Color.Blue
        dg_display.RowColor(6) = Color.Blue
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.TheDataGrid(i, 0).Style.ForeColor = Color.White
            dg_display.TheDataGrid(i, 6).Style.ForeColor = Color.White
        Next
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        Call DisplayDownGrid()

        Return True
    End Function
    Private Sub DisplayDownGrid()

        ' The form's control collection returns Nothing when no control is named Label2.
        lbl = Me.hot_key_form.Controls("Label2")

    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 9
    End Sub
    ''' <summary>
    ''' The scale mode is checked at each conversion, so a change in ScaleGeneralSetting shows on
    ''' the next refresh.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If m_objGeneralSet.ScaleMode = ScaleMode.Single Then
            UpdateDataGridS(dg_table)
        Else
            UpdateDataGridM(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridS(ByRef dg_table As datagridTable)
        ' dg_table is indexed row first and column second, the reverse of TheDataGrid in
        ' PrepareGridForDisplay.
        Dim i As Integer, StrFormat As String = ""
        dg_table(1, 0, -1) = "1"
        dg_table(2, 0, -1) = "2"
        dg_table(3, 0, -1) = Language("PPE_HK_Bird_Scales0")

        ' Kg weights get three decimals and Lbs two. With any other unit StrFormat stays empty and
        ' String.Format returns an empty string, so those cells stay blank.
        If weight_unit = WeightUnits.Kg Then
            StrFormat = "{0:0.000}"
        ElseIf weight_unit = WeightUnits.Lbs Then
            StrFormat = "{0:0.00}"
        End If
        For i = 0 To 2
            ' Stored values are divided by 1000 first, so a Bird_Avg of 2450 becomes 2.45 and
            ' shows as "2.450" in Kg.
            dg_table(i + 1, 1, -1) = String.Format(StrFormat, WeightToViewNoFormat(m_objHotKeys.hot_keys.Bird_Avg(i) / 1000))
            ' In single-scale mode the last weights of scales 1 and 2 always have three decimals
            ' and only row 3 follows the unit format. UpdateDataGridM does the reverse.
            If i < 2 Then
                dg_table(i + 1, 3, -1) = String.Format("{0:0.000}", WeightToViewNoFormat(m_objHotKeys.hot_keys.Bird_Last(i) / 1000))
            Else
                dg_table(i + 1, 3, -1) = String.Format(StrFormat, WeightToViewNoFormat(m_objHotKeys.hot_keys.Bird_Last(i) / 1000))
            End If
            dg_table(i + 1, 4, -1) = m_objHotKeys.hot_keys.Bird_Count(i)
        Next
        ' Only the first two scales have a reference weight, so row 3 column 2 is not written.
        For i = 0 To 1
            dg_table(i + 1, 2, -1) = String.Format(StrFormat, WeightToViewNoFormat(m_objHotKeys.hot_keys.Bird_Ref(i) / 1000))
        Next
        Call UpdateFeedBin(dg_table)

    End Sub
    Private Sub UpdateDataGridM(ByRef dg_table As datagridTable)
        Dim i As Integer, StrFormat As String = ""
        dg_table(1, 0, -1) = Language("PPE_HK_Bird_Scales11")
        dg_table(2, 0, -1) = Language("PPE_HK_Bird_Scales12")
        dg_table(3, 0, -1) = Language("PPE_HK_Bird_Scales0")

        If weight_unit = WeightUnits.Kg Then
            StrFormat = "{0:0.000}"
        ElseIf weight_unit = WeightUnits.Lbs Then
            StrFormat = "{0:0.00}"
        End If
        For i = 0 To 2
            ' Multi-scale mode passes average and reference weights through WeightToView with
            ' False. Last weights still use WeightToViewNoFormat.
            dg_table(i + 1, 1, -1) = String.Format(StrFormat, WeightToView(m_objHotKeys.hot_keys.Bird_Avg(i) / 1000, False))
            If i < 2 Then
                dg_table(i + 1, 3, -1) = String.Format(StrFormat, WeightToViewNoFormat(m_objHotKeys.hot_keys.Bird_Last(i) / 1000))
            Else
                dg_table(i + 1, 3, -1) = String.Format("{0:0.000}", WeightToViewNoFormat(m_objHotKeys.hot_keys.Bird_Last(i) / 1000))
            End If
            dg_table(i + 1, 4, -1) = m_objHotKeys.hot_keys.Bird_Count(i)
        Next
        For i = 0 To 1
            dg_table(i + 1, 2, -1) = String.Format(StrFormat, WeightToView(m_objHotKeys.hot_keys.Bird_Ref(i) / 1000, False))
        Next
        Call UpdateFeedBin(dg_table)
    End Sub

    Private Sub UpdateFeedBin(ByRef dg_table As datagridTable)
        For i = 0 To 1
            ' Rows 7 and 8 get bin numbers 1 and 2. The silo status is appended to the language
            ' key, so status 0 looks up "PPE_HotKey_Feed0", and inventory is rounded to a whole
            ' number.
            dg_table(7 + i, 0, -1) = i + 1
            dg_table(7 + i, 1, -1) = Language("PPE_HotKey_Feed" & m_objHotKeys.hot_keys.Silo_Status(i))
            dg_table(7 + i, 2, -1) = String.Format("{0:0}", m_snlArrayFeedInventory(i))
            dg_table(7 + i, 3, -1) = m_objHotKeys.hot_keys.Silo_a2d(i)
            dg_table(7 + i, 4, -1) = m_objHotKeys.hot_keys.Silo_zero(i)
        Next
    End Sub
End Class

''' <summary>
''' Shows one row for each of the two light relays, built from this table's records and three
''' related tables.
''' </summary>
Public Class HK_LightStatus
    Inherits cPlatinumTable

    Private m_objRelaysLayout As RelayLayout
    Private m_objMainScreen As MainScreen
    Private m_objAnalogOutput As AnalogOutput
    Private Const ARRAY_SIZE As Integer = 2
    Private light_status(ARRAY_SIZE - 1) As LightStatus_Struct

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 132
        Me._ShowColumnsHeader = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim tmp_objects As List(Of Object)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        tmp_objects = Me._RelatedObjects
        For i As Integer = 0 To tmp_objects.Count - 1
            Select Case tmp_objects.Item(i).GetType().Name
                Case "RelayLayout" : m_objRelaysLayout = tmp_objects.Item(i)
                Case "MainScreen" : m_objMainScreen = tmp_objects.Item(i)
                Case "AnalogOutput" : m_objAnalogOutput = tmp_objects.Item(i)
                Case Else
            End Select
        Next
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' Related tables are read at offset 0 before this table. The first failure returns False
        ' and skips the rest.
        If Not m_objRelaysLayout.ReadData(Primary, 0) Then Return False
        If Not m_objMainScreen.ReadData(Primary, 0) Then Return False
        If Not m_objAnalogOutput.ReadData(Primary, 0) Then Return False
        Return MyBase.ReadData(Primary, offset)
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 is unpacked; other versions leave light_status and the related tables
        ' unchanged.
        If Me.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim byte_pos As Integer, i As Integer = 0, conv_counter As Integer = 1, total_bytes As Integer = m_intTotalTableDataSize
        ' The loop steps through m_intTotalTableDataSize one record length at a time, unpacking
        ' I_Old, I_New and I_Now of the next record on each pass. A table of two records makes two
        ' passes, for i 0 and 1.
        For byte_pos = 1 To total_bytes Step Len(light_status(1))
            ElementConverter(conv_buf, light_status(i).I_Old, data_direction, conv_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, light_status(i).I_New, data_direction, conv_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, light_status(i).I_Now, data_direction, conv_counter, Me.IsBigEndian)
            i = i + 1
        Next
        m_objRelaysLayout.CopyData(data_direction)
        m_objMainScreen.CopyData(data_direction)
        m_objAnalogOutput.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_HK_Light_Status0")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_HK_Light_Status1")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PPE_HK_Light_Status2")
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ColumnHeadersHeight = 25
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Me.Table_Version = 1 Then
            m_intTableTotalColumns = 4
            m_intTableTotalRows = 2
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer, j As Integer
        For i = 0 To Me.m_intTableTotalRows - 1
            For j = 0 To Me.m_intTableTotalColumns - 1
                dg_table(i, j, -1) = "-----"
            Next
        Next
        ' Column 0 always names the relay. Columns 1 to 3 keep "-----" unless the relay or a
        ' matching analog output exists.
        dg_table(0, 0, -1) = GetRelayLanguageString(modConsts.Relays.light1)
        dg_table(1, 0, -1) = GetRelayLanguageString(modConsts.Relays.light2)

        For i = 0 To ARRAY_SIZE - 1
            If m_objRelaysLayout.RelayExist(modConsts.Relays.light1 + i) Then
                ' LightRelayStatus returns 0 or 1 to complete the on/off language key.
                dg_table(i, 1, -1) = Language("PPE_On_Off" & LightRelayStatus(modConsts.Relays.light1 + i))
            End If
            If LightAnalogExist(i) Then
                ' I_New is shown as a whole percent and I_Now with one decimal, so 40 becomes
                ' "40.0%".
                dg_table(i, 2, -1) = String.Format("{0:0}", light_status(i).I_New) & "%"
                dg_table(i, 3, -1) = String.Format("{0:0.0}", light_status(i).I_Now) & "%"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when any analog output slot holds num + 5, so light 0 matches 5 and light 1
    ''' matches 6. The loop does not stop at the first match, but the result is the same.
    ''' </summary>
    Private Function LightAnalogExist(ByVal num As Integer) As Boolean
        Dim j As Integer, temp As Boolean = False
        For j = 0 To m_objAnalogOutput.AnalogOutCount - 1
            If m_objAnalogOutput(j) = num + 5 Then
                temp = True
            End If
        Next
        Return temp
    End Function

    ''' <summary>
    ''' Scans relay layout positions 1 to 40 and takes the first one assigned to relay. With no
    ''' match the light reads as off.
    ''' </summary>
    Private Function LightRelayStatus(ByVal relay As modConsts.Relays) As Integer
        Dim i As Integer, pos As Integer = -1
        For i = 1 To 40
            If m_objRelaysLayout(i) = relay Then
                pos = i
                Exit For
            End If
        Next
        If pos = -1 Then
            Return 0
        Else
            ' Output states 1 and 3 count as on and all others as off, so state 3 leads to
            ' "PPE_On_Off1".
            If m_objMainScreen.v.Outputs(pos) = 3 Or m_objMainScreen.v.Outputs(pos) = 1 Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Left empty, like ValueValidation, because the grid is read-only.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
