' Combines other tables into one editable view of feed inventory: two weight rows and, only when
' no scale in the layout is a feed bin, a third row choosing the active feed bin. InitializeTable
' picks the related objects by type name, and CopyData and TransmitData delegate to Sys_FeedInv
' and FeedCon. Shown weights come from MainScreen, while edits are written into FeedCon and
' Sys_FeedInv. feed_bin_define decides both the row count in SetRowsAndColsNum and whether row 2
' is read or written, so those calls agree. Grid work acts only when Table_Version is 6.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class Sys_FeedInvDisplay
    Inherits cTable
    Private m_objSys_FeedInv As Sys_FeedInv
    Private m_objFeedCon As FeedCon
    Private m_objFeedInventory As FeedInventory
    Private m_objMainScreen As MainScreen
    Private m_objScaleLayout As ScaleLayout

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 112
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matching is by runtime type name. A related object that is not supplied leaves its field
        ' Nothing, and the other members then dereference it.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "MainScreen"
                    m_objMainScreen = _RelatedObjects(i)
                Case "Sys_FeedInv"
                    m_objSys_FeedInv = _RelatedObjects(i)
                Case "FeedCon"
                    m_objFeedCon = _RelatedObjects(i)
                Case "FeedInventory"
                    m_objFeedInventory = _RelatedObjects(i)
                Case "ScaleLayout"
                    m_objScaleLayout = _RelatedObjects(i)
            End Select
        Next
    End Sub


    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean

        ' Sys_FeedInv goes first, and a failure there returns False without sending FeedCon.
        If (m_objSys_FeedInv.TransmitData(Primery, offset) = False) Then Return False

        If (m_objFeedCon.TransmitData(Primery, offset) = False) Then Return False

        Return True
    End Function


    Public Overrides Sub CopyData(data_direction As DataDirection)


        ' Both related tables are called with direction value 0, whatever data_direction this call
        ' received.
        m_objSys_FeedInv.CopyData(0)
        m_objFeedCon.CopyData(0)


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 6
                Return DisplayDataGridVer6(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.set_ColumnAlignment(0, DataGridViewContentAlignment.MiddleLeft)
        dg_display.set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(1, 1) = "{0:0}"

        ' Row 2 gets the feed bin combo with three entries, and its text is looked up with
        ' ActiveFeedBin as the suffix.
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(2, 1) = Language("PPE_Set_Feed_Combo0")
        dg_display.ComboCellList(2, 1) = Language("PPE_Set_Feed_Combo1")
        dg_display.ComboCellList(2, 1) = Language("PPE_Set_Feed_Combo2")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 6
                m_intTableTotalColumns = 2
                ' With no feed bin scale in the layout, the active bin row is shown, giving 3
                ' rows; otherwise only the two weight rows remain.
                If (feed_bin_define() = False) Then
                    m_intTableTotalRows = 3
                Else
                    m_intTableTotalRows = 2
                End If

        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 6
                UpdateDataGridVer6(dg_table)

        End Select
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Dim i As Integer

        'point names
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PPE_Set_Point" & (i + 75))
        Next
        If (feed_bin_define() = False) Then
            dg_table(2, 1) = Language("PPE_Set_Feed_Combo" & CByte(m_objSys_FeedInv.ActiveFeedBin))
        End If
        ' Weights are read from MainScreen's FeevInventory entries 1 and 2, converted with
        ' WeightToViewNoFormat and shown with no decimals.
        dg_table(0, 1) = String.Format("{0:0}", WeightToViewNoFormat(m_objMainScreen.FeevInventory(1)))
        dg_table(1, 1) = String.Format("{0:0}", WeightToViewNoFormat(m_objMainScreen.FeevInventory(2)))

        UpdateHelpArray(dg_table)
    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 6
                UpdateStructVer6(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer6(dg_table As datagridTable, dg_display As datagridDisplay)

        If (feed_bin_define() = False) Then
            m_objSys_FeedInv.ActiveFeedBin = dg_display(2, 1)
        End If

        ' Edited weights go to FeedCon entries 1 and 2 after WeightToTransmit, not back into
        ' MainScreen, where they were read from.
        m_objFeedCon(1) = WeightToTransmit(dg_display(0, 1))
        m_objFeedCon(2) = WeightToTransmit(dg_display(1, 1))

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 6
                ValueValidationVer6(row_num, col_num, dg_table)
        End Select

    End Sub

    Private Sub ValueValidationVer6(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim min, max
        Dim val As Object

        min = 0
        max = 0

        val = dg_table(row_num, col_num)
        If (val.ToString = "") Then   'No value in cell - enter old value
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Rows 0 and 1 are weights. Row 2 is the combo and is accepted unchecked, which also
        ' leaves help_array untouched.
        Select Case row_num
            Case 0 To 1

                ' If CheckMinus or IsNumeric rejects the text, the last accepted value from
                ' help_array is put back with no message.
                If ((CheckMinus(val) = False) Or (IsNumeric(val) = False)) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                min = 0
                ' The upper bound depends on the current weight unit: 999999 in kilograms, 220258
                ' otherwise. For example, 300000 passes in kilograms but is refused in the other
                ' unit.
                If (weight_unit = WeightUnits.Kg) Then
                    max = 999999
                Else
                    max = 220258
                End If
            Case 2
                Exit Sub

        End Select


        If (CheckMinMaxValue(val, min, max) = False) Then
            ShowMinMaxMsg(Language("PPE_Message3"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Only a value that passed every check becomes the new fallback for later rejections.
        help_array(row_num, col_num) = val
    End Sub

    ''' <summary>
    ''' Returns True when any of scale layout entries 0 to 3 is FeedBin or FeedBinControl. The loop
    ''' does not stop early, so all four entries are checked.
    ''' </summary>
    Private Function feed_bin_define() As Boolean
        Dim i As Integer
        Dim ret As Boolean
        ret = False
        For i = 0 To 3
            If (m_objScaleLayout(i) = ScaleTypes.FeedBin) Or (m_objScaleLayout(i) = ScaleTypes.FeedBinControl) Then
                ret = True
            End If
        Next

        Return ret
    End Function

End Class
