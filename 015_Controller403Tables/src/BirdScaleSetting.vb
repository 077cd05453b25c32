' Shows and edits the scale's active-hours window and its weight ranges as a two-column
' label/value grid. The layout depends on the scale mode: six rows for sexed, and eight for mixed,
' split into a male and a female block. It extends GlobalSetting, sharing its
' m_structGlobalSetting and m_enumScaleMode. It also holds a ReferenceWeight object, picked up in
' InitializeTable, for the two sexed-mode reference weights. The sizing, formatting, filling and
' reading methods all use the same row indices, so a row moved in one must move in all.
' TransmitData sends the base settings first and then the reference weights.
Imports DalnoMex
Imports Ralsator

Partial Public Class BirdScaleSetting
    Inherits GlobalSetting
    ''' <summary>
    ''' Supplied through the related objects. The sexed-mode fill and update and every transmit read
    ''' through it, so InitializeTable must find it before those run.
    ''' </summary>
    Private m_objReferenceWeight As ReferenceWeight
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Picks the related object whose runtime type name is exactly ReferenceWeight; if several
        ' match, the last one wins.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "ReferenceWeight"
                    m_objReferenceWeight = _RelatedObjects(i)
            End Select
        Next
        ' The enum converts to its numeric text, so the caption reuses the PP_Sexed_Mixed keys of
        ' the base table's mode combo; a mode value of 1 looks up PP_Sexed_Mixed1 and appends it
        ' in brackets.
        m_strTableCaption = m_strTableCaption & " (" & Language("PP_Sexed_Mixed" & Trim(m_enumScaleMode).ToString) & ")"
    End Sub
    ''' <summary>
    ''' Replaces the base grid setup rather than extending it, so no combo cells are created here;
    ''' the row formats follow the layout that ConvertDataFromStructureToDataTable fills.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        dg_display.RowFormat(0) = "{0:00:00}" 'Two digits in the hours field
        dg_display.RowFormat(1) = "{0:00:00}"
        If m_enumScaleMode = DalnoMex.ScaleMode.Sexed Then
            dg_display.RowFormat(2) = "{0:0}"
            dg_display.RowFormat(3) = "{0:0}"
            ' Pound weights get three decimals, other units two.
            If weight_unit = WeightUnits.LB Then
                dg_display.RowFormat(4) = "{0:0.000}"
                dg_display.RowFormat(5) = "{0:0.000}"
            Else
                dg_display.RowFormat(4) = "{0:0.00}"
                dg_display.RowFormat(5) = "{0:0.00}"
            End If
        Else
            ' Rows 2 and 5 hold the male and female block titles and have no value to format.
            dg_display.SetRowAsHeader(2, 0)
            dg_display.SetRowAsHeader(5, 0)
            dg_display.RowFormat(3) = "{0:0}"
            dg_display.RowFormat(4) = "{0:0}"
            dg_display.RowFormat(6) = "{0:0}"
            dg_display.RowFormat(7) = "{0:0}"
        End If

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 6 'Start_time,End_time,HiRange,LowRange, RefWeight1, RefWeight2 for sexed 
        ' The row count depends on m_enumScaleMode, so the mode must be set, by CopyData or the
        ' ScaleMode property, before the table is sized; any mode other than Mixed gets six rows.
        If m_enumScaleMode = DalnoMex.ScaleMode.Mixed Then
            ' Mixed layout: start, end, male title, male high, male low, female title, female
            ' high, female low, which makes 8 rows.
            m_intTableTotalRows += 2 'Number of rows is bigger by two for mix mode
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            dg_table(0, 0) = Language("BirdScaleSetting_StartTime")
            dg_table(1, 0) = Language("BirdScaleSetting_EndTime")
            dg_table(0, 1) = Utilities.FromNumToTime(m_structGlobalSetting.BeginTime)
            dg_table(1, 1) = Utilities.FromNumToTime(m_structGlobalSetting.EndTime)
            If m_enumScaleMode = DalnoMex.ScaleMode.Sexed Then
                dg_table(2, 0) = Language("BirdScaleSetting_HiRangeForSexed")
                dg_table(3, 0) = Language("BirdScaleSetting_LowRangeForSexed")
                dg_table(4, 0) = Language("BirdScaleSetting_ReferenceWeight1")
                dg_table(5, 0) = Language("BirdScaleSetting_ReferenceWeight2")
                dg_table(2, 1) = m_structGlobalSetting.HiRangeForSexed
                dg_table(3, 1) = m_structGlobalSetting.LowRangeForSexed
                ' The reference weights use indices 1 and 2 and pass through WeightToView for
                ' display; UpdateStruct turns them back with WeightToTransmit.
                dg_table(4, 1) = WeightToView(m_objReferenceWeight.Weight(1), False)
                dg_table(5, 1) = WeightToView(m_objReferenceWeight.Weight(2), False)
            Else
                dg_table(2, 0) = Language("BirdScaleSetting_MaleRangeHeader")
                dg_table(3, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                dg_table(4, 0) = Language("BirdScaleSetting_LowRangeForMixed")
                dg_table(5, 0) = Language("BirdScaleSetting_FemaleRangeHeader")
                dg_table(6, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                dg_table(7, 0) = Language("BirdScaleSetting_LowRangeForMixed")
                dg_table(3, 1) = m_structGlobalSetting.MaleHiRangeForMixed
                dg_table(4, 1) = m_structGlobalSetting.MaleLowRangeForMixed
                dg_table(6, 1) = m_structGlobalSetting.FemaleHiRangeForMixed
                dg_table(7, 1) = m_structGlobalSetting.FemaleLowRangeForMixed
            End If
            ' Snapshots the filled table into help_array, the last accepted values that validation
            ' restores when an edit is rejected.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateDataGridVer5")
        End Try
    End Sub
    ''' <summary>
    ''' Does not call the base version, so the mode, uniformity range and curve selection in the
    ''' structure keep their current values. Times come from the table text, ranges from the display
    ''' grid, and weights from the table; mixed mode leaves the reference weights untouched.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structGlobalSetting.BeginTime = Utilities.FromTimeToNum(dg_table(0, 1))
        m_structGlobalSetting.EndTime = Utilities.FromTimeToNum(dg_table(1, 1))
        If (m_enumScaleMode = DalnoMex.ScaleMode.Sexed) Then
            m_structGlobalSetting.HiRangeForSexed = dg_display(2, 1)
            m_structGlobalSetting.LowRangeForSexed = dg_display(3, 1)
            m_objReferenceWeight.Weight(1) = WeightToTransmit(dg_table(4, 1))
            m_objReferenceWeight.Weight(2) = WeightToTransmit(dg_table(5, 1))
        Else
            m_structGlobalSetting.MaleHiRangeForMixed = dg_display(3, 1)
            m_structGlobalSetting.MaleLowRangeForMixed = dg_display(4, 1)
            m_structGlobalSetting.FemaleHiRangeForMixed = dg_display(6, 1)
            m_structGlobalSetting.FemaleLowRangeForMixed = dg_display(7, 1)
        End If
    End Sub
    ''' <summary>
    ''' The same row index means different fields in the two layouts: row 3 is the sexed low range
    ''' but the mixed male high range.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If m_enumScaleMode = DalnoMex.ScaleMode.Sexed Then
            CheckValidationForSexed(row_num, col_num, dg_table)
        Else
            CheckValidationForMixed(row_num, col_num, dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Both sends use the same Primery and offset. A base failure returns before the reference
    ''' weights are converted or sent, and CopyData with FromDataGridtoStruct runs just before the
    ''' weights' own send.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        If MyBase.TransmitData(Primery, offset) = False Then Return False
        m_objReferenceWeight.CopyData(DataDirection.FromDataGridtoStruct)
        If m_objReferenceWeight.TransmitData(Primery, offset) = False Then Return False
        Return True
    End Function

End Class
