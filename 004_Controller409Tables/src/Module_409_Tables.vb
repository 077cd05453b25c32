' Three controller tables share scale configuration. ScaleLayout holds the installed type of four
' scale channels. ScaleTest shows each channel's type beside its raw A/D reading, and
' ScaleCalibration shows per-channel factor and offset. Each class fills a byte buffer through
' CopyData, builds its grid through SetRowsAndColsNum, PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable, and reads edits back in UpdateStruct. ScaleTest and
' ScaleCalibration find the ScaleLayout among the related objects passed to InitializeTable and
' label their channels through its default property. ScaleLayout also hands its feed-scale and
' silo flags to callers through UpdateVariables.
Imports DalnoMex
Imports SolnoLio
Public Class ScaleLayout
    Inherits cPlatinumTable

    Public Sub New()
        m_intTableCommandID = 56
    End Sub

    ''' <summary>
    ''' Indexes above the last channel return NONE instead of throwing; with four channels, item(4)
    ''' yields NONE.
    ''' </summary>
    Default Public ReadOnly Property item(ByVal i As Integer) As modConsts.Installed_Scales
        Get
            If i > m_arrInstalledScales.Length - 1 Then 'checking for valid value
                Return modConsts.Installed_Scales.NONE
            End If
            Return m_arrInstalledScales(i)
        End Get
    End Property

    Public ReadOnly Property SiloSelected As Boolean
        Get
            Return m_boolSiloSelected
        End Get
    End Property

    ''' <summary>
    ''' Four channels, indexes 0 to 3; its length sets the row count in SetRowsAndColsNum and the
    ''' loop bounds in CopyData.
    ''' </summary>
    Private m_arrInstalledScales(3) As modConsts.Installed_Scales
    ''' <summary>
    ''' True when any channel type lies between 3 and 6; recomputed by both CopyData and
    ''' UpdateStruct.
    ''' </summary>
    Private m_boolSiloSelected As Boolean = False 'Do not delete this variable
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim j As Integer
        Dim l_value As Byte
        Try
            m_boolSiloSelected = False
            For j = 0 To m_arrInstalledScales.Length - 1
                ' For WriteToStructure the stored type is loaded into l_value before conversion;
                ' in the other direction l_value is whatever ElementConverter yields, and it is
                ' then stored back into the array.
                If data_direction = DataDirection.WriteToStructure Then
                    l_value = m_arrInstalledScales(j)
                End If
                ' Each channel occupies one byte, and channel j sits at buffer index j + 1, so
                ' channels 0 to 3 map to indexes 1 to 4.
                Utilities.ElementConverter(conv_buf, l_value, data_direction, j + 1)
                m_arrInstalledScales(j) = l_value
                ' Types 3 to 6 count as silo scales. The flag is cleared before this loop, so it
                ' reflects only the types just copied.
                If m_arrInstalledScales(j) > 2 And _
                m_arrInstalledScales(j) < 7 Then
                    m_boolSiloSelected = True
                End If
            Next
        Catch ex As Exception
            ' The error is logged and then rethrown with the class and method name added, so the
            ' caller still sees the failure.
            Utilities.WriteErrorToFile("SacleLayout", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            Throw New Exception("In SacleLayout,CopyData" & ControlChars.NewLine & ex.ToString)
        End Try

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim j As Integer
        Dim i As modConsts.Installed_Scales
        Try
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Channel")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Type")
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
            ' Every row gets the same eight combo entries for values 0 to 7. They use the same key
            ' pattern as ConvertDataFromStructureToDataTable, so each cell's text matches one of
            ' the entries.
            For j = 0 To m_intTableTotalRows - 1
                i = 0
                While i <= 7
                    dg_display.ComboCellList(j, 1) = Language("PP_ScaleLayoutCombo_" & i.ToString)
                    i = i + 1
                End While
            Next

            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("SacleLayout", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' One row per channel and two columns: channel number and type.
        m_intTableTotalRows = m_arrInstalledScales.Length
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Try
            For i = 0 To m_intTableTotalRows - 1
                ' Channel numbers are shown 1-based.
                dg_table(i, 0) = i + 1
                dg_table(i, 1) = Language("PP_ScaleLayoutCombo_" & m_arrInstalledScales(i).ToString)
            Next
            Return
        Catch ex As Exception
            Utilities.WriteErrorToFile("SacleLayout", "ConvertDataFromStructureToDataTable", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, _
    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            ' Both flags are reset before the loop, so they reflect only the rows just read; a
            ' single FEED_SCALE row is enough to mark the feed scale as existing.
            m_enumFeedScale = DalnoMex.FeedScale.NotExist   'Do not delete this statement
            m_boolSiloSelected = False
            Dim i As Integer
            For i = 0 To m_intTableTotalRows - 1
                ' The selected type is read from the display grid, not from dg_table, and
                ' converted to its integer value.
                m_arrInstalledScales(i) = CInt(dg_display.Item(i, 1))
                If m_arrInstalledScales(i) = modConsts.Installed_Scales.FEED_SCALE Then
                    m_enumFeedScale = DalnoMex.FeedScale.Exist  'Do not delete this statement
                End If
                ' Same 3 to 6 range as CopyData; for example, types 2, 4, 0, 0 set the silo flag
                ' because of the 4.
                If m_arrInstalledScales(i) > 2 And _
                m_arrInstalledScales(i) < 7 Then
                    m_boolSiloSelected = True
                End If
            Next
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the loop may stop with only some
            ' channels updated.
            MessageBox.Show(ex.Message, "ScaleLayout::UpdateStructVer1")
        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, _
    ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_enumFeedScale)  'Do not delete this statement
        VariablesList.Add(m_boolSiloSelected)
    End Sub
End Class
''' <summary>
''' Read-only view of four external scale channels: row 0 shows each channel's configured type and
''' row 1 its raw A/D value.
''' </summary>
Public Class ScaleTest
    Inherits cPlatinumTable
    Protected m_objScaleLayout As ScaleLayout

    Public Sub New()
        m_intTableCommandID = 90
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
    End Sub
    ''' <summary>
    ''' Filled two bytes per entry by CopyData.
    ''' </summary>
    Protected a_to_d(3) As UShort '4 external scales
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim i As Integer
        Dim l_name As String
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Picks the ScaleLayout among the related objects by runtime type name;
        ' ConvertDataFromStructureToDataTable calls its default property, so one must be supplied.
        For i = 0 To _RelatedObjects.Count - 1
            l_name = _RelatedObjects(i).GetType.Name
            Select Case l_name
                Case "ScaleLayout"
                    m_objScaleLayout = _RelatedObjects(i)
            End Select
        Next


    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Try
            Dim i As Integer = 0
            ' Each UShort takes two bytes, so j steps through 1, 3, 5, 7 for a_to_d(0) to
            ' a_to_d(3) when the data size is 8, while i counts entries alongside it.
            For j As Integer = 1 To m_intTotalTableDataSize Step 2
                Utilities.ElementConverter(conv_buf, a_to_d(i), data_direction, j)
                i += 1
            Next
        Catch ex As Exception
            ' Errors are reported in a message box and not rethrown.
            MessageBox.Show(ex.Message, "ScaleTest::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.ReadOnly = True
        Dim j As Integer
        ' Column 0 holds the row labels, and columns 1 to 4 are headed by channel number.
        For j = 1 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(j).HeaderText = "-- " & j & " --"
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim j As Integer
        Try
            dg_table(0, 0) = Language("PP_Type")
            dg_table(1, 0) = Language("PP_A2D")
            For j = 1 To m_intTableTotalColumns - 1
                ' Column j shows channel j - 1, so column 1 is channel 0.
                dg_table(0, j) = Language("PP_ScaleLayoutCombo_" & m_objScaleLayout.item(j - 1).ToString)
                dg_table(1, j) = a_to_d(j - 1)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleTest::UpdateDataGridVer1")
        End Try
    End Sub


End Class

''' <summary>
''' Calibration of external weight scales
''' </summary>
''' <remarks></remarks>
Public Class ScaleCalibration
    Inherits cPlatinumTable

    Private m_objScaleLayout As ScaleLayout
    ''' <summary>
    ''' One offset and one factor per channel. Initialize sizes both arrays to four entries and is
    ''' called in the constructor before any access.
    ''' </summary>
    Structure ScaleCalibration_Struct
        Dim Scale_Offset() As Short
        Dim Scale_Factor() As Single
        Sub Initialize()
            ReDim Scale_Offset(3)
            ReDim Scale_Factor(3)
        End Sub
    End Structure
    Dim scale_calibration As ScaleCalibration_Struct

    Public Sub New()
        m_intTableCommandID = 17
        _ShowColumnsHeader = True
        scale_calibration.Initialize()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim i As Integer
        Dim l_name As String
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To _RelatedObjects.Count - 1
            l_name = _RelatedObjects(i).GetType.Name
            Select Case l_name
                Case "ScaleLayout"
                    m_objScaleLayout = _RelatedObjects(i)
            End Select
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer(data_direction)
    End Sub


    'this procedure take data from table section and insert it to the table
    '"conv_buf" it is a buffer which the controller send or receive the data from pc
    '"data_direction" can be from PC to controller or from controller to PC
    '"j" is the index of your bytes order (it put content of conv_buf with specific byte into relevant structure variable)
    'if your variable consists from few bytes you should control the bytes order(each byte has relevant index - its depend on table section order)
    Private Sub CopyDataVer(ByVal data_direction As DataDirection)
        Dim j, i As Integer

        ' j is set once and passed to every conversion; it is not advanced here, so where each
        ' value lands in conv_buf depends on how ElementConverterA treats j. For each channel the
        ' offset is converted before the factor.
        j = 1
        For i = 0 To 3
            Utilities.ElementConverterA(conv_buf, scale_calibration.Scale_Offset(i), data_direction, j)
            Utilities.ElementConverterA(conv_buf, scale_calibration.Scale_Factor(i), data_direction, j)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer(dg_display)
    End Function
    Private Function DisplayDataGridVer(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim j As Integer
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Channel")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Type")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Factor")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Offset")

        ' Every column is made read-only after its header is set.
        For j = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(j).ReadOnly = True
        Next
        ' The offset column is shown as an integer.
        dg_display.ColumnFormat(3) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 4
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        UpdateDataGridVer(dg_table)
    End Sub
    Private Sub UpdateDataGridVer(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Dim shown_factor As Object
        Dim l_format As String = "{0:0}"
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = Language("PP_ScaleLayoutCombo_" & m_objScaleLayout.item(i).ToString)
            ' Channel types 0 to 2 and FEED_SCALE show the factor as an integer; every other type
            ' shows three decimals.
            Select Case m_objScaleLayout.item(i)
                Case 0 To 2, modConsts.Installed_Scales.FEED_SCALE
                    l_format = "{0:0}"
                Case Else
                    l_format = "{0:0.000}"
            End Select
            shown_factor = scale_calibration.Scale_Factor(i)
            ' In metric units the factor is divided by 2.2026 for display only. For example, a
            ' stored 22.026 on a channel of another type shows as 10.000, and the stored value is
            ' unchanged.
            If WeightUnit = DalnoMex.WeightUnits.Metric Then
                shown_factor /= 2.2026
            End If
            dg_table(i, 2) = String.Format(l_format, shown_factor)
            dg_table(i, 3) = scale_calibration.Scale_Offset(i)
        Next
        ' Saves the shown values so ValueValidation can restore a cell from help_array.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, _
    ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer(dg_table, dg_display)
    End Sub

    'update ControllerTable structure (the memory table in PC) by the data from datagrid
    Private Sub UpdateStructVer(ByVal dg_table As DalnoMex.datagridTable,
     ByVal dg_display As DalnoMex.datagridDisplay)

        Dim i As Integer
        ' Only the offset column is read back; factors keep the values they got from CopyData.
        For i = 0 To m_intTableTotalRows - 1
            scale_calibration.Scale_Offset(i) = CShort(dg_table(i, 3))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer,
    ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ValueValidationVer(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer(ByVal row_num As Integer,
    ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim minDta As Object = 0
        Dim maxData As Object = 0
        Dim curData As Object = dg_table(row_num, col_num)
        ' An empty cell is reverted to the last accepted value held in help_array.
        If dg_table(row_num, col_num).ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Values that are not numeric or that fail CheckMinus are reverted in the same way.
            If Not Utilities.CheckMinus(curData) Or Not IsNumeric(curData) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                maxData = 32000
                minDta = -32000
                ' Bounds are -32000 and 32000. For example, -150 is kept and recorded in
                ' help_array as the new fallback, while 32500 shows the range message and reverts.
                If Utilities.CheckMinMaxValue(curData, minDta, maxData) Then
                    dg_table(row_num, col_num) = curData
                    help_array(row_num, col_num) = dg_table(row_num, col_num)
                Else
                    Utilities.ShowMinMaxMsg(Language("PP_Message5"), minDta, maxData)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                End If
            End If
        End If
    End Sub
End Class
