' Edits the bird scale settings: start and end times, weight ranges and, in sexed mode, reference
' weights held in a separate ReferenceWeight table. InitializeTable must run first, because it
' finds that table among the related objects and decides whether the third and fourth reference
' weights are used. SetRowsAndColsNum, PrepareGridForDisplay, ConvertDataFromStructureToDataTable
' and UpdateStruct each branch on memory version and scale mode, and must agree on one row layout,
' with column 0 holding labels and column 1 holding values. TransmitData sends the base settings
' and then the reference weights.
Imports DalnoMex
Imports SolnoLio

Partial Public Class BirdScaleSetting
    Inherits GlobalSetting
    ''' <summary>
    ''' Found by type name in InitializeTable. In sexed mode it is read and written through its
    ''' 1-based Weight property, and TransmitData sends it after the base settings.
    ''' </summary>
    Dim m_objReferenceWeight As ReferenceWeight
    ''' <summary>
    ''' True when the platinum type is outside the list in InitializeTable, which enables reference
    ''' weights 3 and 4 in the grid; the same list makes ReferenceWeight keep only two weights.
    ''' </summary>
    Dim PP_Pro_Only As Boolean

    Public Sub New()
        MyBase.New()

        ' Turns off the column header row for this table's grid.
        _ShowColumnsHeader = False

    End Sub


    ''' <summary>
    ''' The getter reads the mode from the program setup; the setter stores into m_enumScaleMode,
    ''' the field that the branches in this class test.
    ''' </summary>
    Public Overrides Property ScaleMode As DalnoMex.ScaleMode
        Get
            Return (m_objProgramSetup.ScaleMode)
        End Get
        Set(value As DalnoMex.ScaleMode)
            MyBase.m_enumScaleMode = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                     Optional ByVal RelatedObjects As _
                                     System.Collections.Generic.List(Of Object) = Nothing)
        ' The loop below reads _RelatedObjects after the base setup has run; if several
        ' ReferenceWeight objects are present, the last one wins.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Int32 = 0 To _RelatedObjects.Count - 1

            ' Matching is by runtime type name, so only an object whose class is exactly
            ' ReferenceWeight is taken and others are ignored. If none is found the field stays
            ' Nothing, and the sexed-mode reads of Weight would fail.
            Select Case _RelatedObjects.Item(i).GetType.Name

                Case "ReferenceWeight"
                    m_objReferenceWeight = _RelatedObjects.Item(i)


            End Select

        Next

        ' Platinum types in this list get two reference weights; any other type, e.g. 1105, gets
        ' four, matching the list ReferenceWeight uses to size its array.
        Select Case m_enumPlatinumType

            Case 1101, 1102, 1103, 1107, 1108, 1109, 1117, 1118, 1120
                PP_Pro_Only = False
            Case Else
                PP_Pro_Only = True
        End Select

        ' The caption is the table's language name followed by a localized mode label in
        ' parentheses; the language key is "PP_Sexed_Mixed" with the scale mode appended as text.
        m_strTableCaption = m_strTableLangaugeName & " (" & _
        Language("PP_Sexed_Mixed" & Trim(m_enumScaleMode).ToString) & ")"

    End Sub

    ''' <summary>
    ''' Sets alignment, read-only state and per-row number formats; the row indices match those that
    ''' ConvertDataFromStructureToDataTable fills for the same version and mode. Always returns
    ''' True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' The label column cannot be edited; only column 1 holds values.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 0 and 1 hold the start and end times produced by FromNumToTime.
        dg_display.RowFormat(0) = "{0:00:00}"
        dg_display.RowFormat(1) = "{0:00:00}"


            ' Memory versions 1 to 22 support only two reference weights and treat every mode
            ' other than Sexed as Mixed; later versions lay out each of the four modes separately.
            Select Case m_intMemoryVersion

                Case 1 To 22

                    If m_enumScaleMode = ScaleMode.Sexed Then   'SEX

                        dg_display.RowFormat(2) = "{0:0}"
                        dg_display.RowFormat(3) = "{0:0}"

                        ' Weights show two decimals in kilograms and three in any other unit.
                        If m_objProgramSetup.WeightUnit = WeightUnits.Kg Then

                            dg_display.RowFormat(4) = "{0:0.00}"
                            dg_display.RowFormat(5) = "{0:0.00}"

                        Else

                            dg_display.RowFormat(4) = "{0:0.000}"
                            dg_display.RowFormat(5) = "{0:0.000}"

                        End If


                    Else   'MIXED

                        ' Rows 2 and 5 are the male and female header rows with no value; the
                        ' whole-number range values sit in rows 3-4 and 6-7.
                        dg_display.SetRowAsHeader(2, 0)
                        dg_display.SetRowAsHeader(5, 0)

                        dg_display.RowFormat(3) = "{0:0}"
                        dg_display.RowFormat(4) = "{0:0}"

                        dg_display.RowFormat(6) = "{0:0}"
                        dg_display.RowFormat(7) = "{0:0}"

                    End If


                Case Else

                    Select Case m_enumScaleMode

                        Case ScaleMode.Sexed   'SEX

                            dg_display.RowFormat(2) = "{0:0}"
                            dg_display.RowFormat(3) = "{0:0}"

                            If m_objProgramSetup.WeightUnit = WeightUnits.Kg Then

                                dg_display.RowFormat(4) = "{0:0.00}"
                                dg_display.RowFormat(5) = "{0:0.00}"
                                dg_display.RowFormat(6) = "{0:0.00}"
                                dg_display.RowFormat(7) = "{0:0.00}"

                            Else

                                dg_display.RowFormat(4) = "{0:0.000}"
                                dg_display.RowFormat(5) = "{0:0.000}"
                                dg_display.RowFormat(6) = "{0:0.000}"
                                dg_display.RowFormat(7) = "{0:0.000}"

                            End If

                        Case ScaleMode.Mixed       'MIXED

                            dg_display.SetRowAsHeader(2, 0)
                            dg_display.SetRowAsHeader(5, 0)

                            dg_display.RowFormat(3) = "{0:0}"
                            dg_display.RowFormat(4) = "{0:0}"

                            dg_display.RowFormat(6) = "{0:0}"
                            dg_display.RowFormat(7) = "{0:0}"


                        ' Female-only and male-only modes have just one range pair, in rows 2 and
                        ' 3, giving a four-row table.
                        Case ScaleMode.FemaleMixed
                            dg_display.RowFormat(2) = "{0:0}"
                            dg_display.RowFormat(3) = "{0:0}"

                        Case ScaleMode.MaleMixed
                            dg_display.RowFormat(2) = "{0:0}"
                            dg_display.RowFormat(3) = "{0:0}"

                    End Select


            End Select

        Return True

    End Function


    ''' <summary>
    ''' Row counts must match the rows the other methods index. For example, version 22 Sexed gives
    ''' 6 rows (2 times, 2 ranges, 2 weights), version 22 Mixed gives 6+2=8, later Sexed or Mixed
    ''' gives 4+4=8, and later FemaleMixed or MaleMixed stays at 4.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        ' Column 0 holds labels and column 1 holds values.
        m_intTableTotalColumns = 2

            Select Case m_intMemoryVersion

                Case 1 To 22

                    m_intTableTotalRows = 6

                    If m_enumScaleMode = ScaleMode.Mixed Then
                        m_intTableTotalRows += 2
                    End If


                Case Else
                    m_intTableTotalRows = 4

                    Select Case m_enumScaleMode

                        ' Sexed and Mixed both add four rows; FemaleMixed and MaleMixed add none.
                        Case ScaleMode.Sexed
                            m_intTableTotalRows += 4

                        Case ScaleMode.Mixed
                            m_intTableTotalRows += 4

                    End Select


            End Select


    End Sub

    ''' <summary>
    ''' Writes localized labels into column 0 and current values into column 1, following the same
    ''' row layout as SetRowsAndColsNum and PrepareGridForDisplay.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Try

            dg_table.Value(0, 0) = Language("BirdScaleSetting_StartTime")
            dg_table.Value(1, 0) = Language("BirdScaleSetting_EndTime")

            ' Stored begin and end times are turned into display text; UpdateStruct applies the
            ' reverse conversion, FromTimeToNum.
            dg_table.Value(0, 1) = DalnoMex.Utilities.FromNumToTime(m_structGlobalSetting.BeginTime)
            dg_table.Value(1, 1) = DalnoMex.Utilities.FromNumToTime(m_structGlobalSetting.EndTime)

            Select Case m_intMemoryVersion

                Case 1 To 22

                    If m_enumScaleMode = ScaleMode.Sexed Then   'SEX

                        dg_table.Value(2, 0) = Language("BirdScaleSetting_HiRangeForSexed")
                        dg_table.Value(3, 0) = Language("BirdScaleSetting_LowRangeForSexed")

                        dg_table.Value(4, 0) = Language("BirdScaleSetting_ReferenceWeight1")
                        dg_table.Value(5, 0) = Language("BirdScaleSetting_ReferenceWeight2")

                        dg_table.Value(2, 1) = m_structGlobalSetting.HiRangeForSexed
                        dg_table.Value(3, 1) = m_structGlobalSetting.LowRangeForSexed

                        ' Reference weights are indexed from 1 and converted for display by
                        ' WeightToView. The index must not exceed the reference table's size, or
                        ' the Weight property shows a message and yields 0.
                        dg_table.Value(4, 1) = WeightToView(m_objReferenceWeight.Weight(1), False)
                        dg_table.Value(5, 1) = WeightToView(m_objReferenceWeight.Weight(2), False)

                    Else  'Mixed

                        dg_table.Value(2, 0) = Language("BirdScaleSetting_MaleRangeHeader")
                        dg_table.Value(3, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                        dg_table.Value(4, 0) = Language("BirdScaleSetting_LowRangeForMixed")

                        dg_table.Value(5, 0) = Language("BirdScaleSetting_FemaleRangeHeader")
                        dg_table.Value(6, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                        dg_table.Value(7, 0) = Language("BirdScaleSetting_LowRangeForMixed")

                        ' Header rows 2 and 5 get only a label in column 0; their value cell is
                        ' not written.
                        dg_table.Value(3, 1) = m_structGlobalSetting.MaleHiRangeForMixed
                        dg_table.Value(4, 1) = m_structGlobalSetting.MaleLowRangeForMixed

                        dg_table.Value(6, 1) = m_structGlobalSetting.FemaleHiRangeForMixed
                        dg_table.Value(7, 1) = m_structGlobalSetting.FemaleLowRangeForMixed

                    End If

                Case Else
                    Select Case m_enumScaleMode

                        Case ScaleMode.Sexed  'SEX

                            dg_table.Value(2, 0) = Language("BirdScaleSetting_HiRangeForSexed")
                            dg_table.Value(3, 0) = Language("BirdScaleSetting_LowRangeForSexed")
                            dg_table.Value(4, 0) = Language("BirdScaleSetting_ReferenceWeight1")
                            dg_table.Value(5, 0) = Language("BirdScaleSetting_ReferenceWeight2")
                            dg_table.Value(6, 0) = Language("BirdScaleSetting_ReferenceWeight3")
                            dg_table.Value(7, 0) = Language("BirdScaleSetting_ReferenceWeight4")

                            dg_table.Value(2, 1) = m_structGlobalSetting.HiRangeForSexed
                            dg_table.Value(3, 1) = m_structGlobalSetting.LowRangeForSexed
                            dg_table.Value(4, 1) = WeightToView(m_objReferenceWeight.Weight(1), False)
                            dg_table.Value(5, 1) = WeightToView(m_objReferenceWeight.Weight(2), False)
                            ' Weights 3 and 4 are labelled in every case, but their values are
                            ' filled only when PP_Pro_Only is True; otherwise the value cells of
                            ' rows 6 and 7 are not written.
                            If PP_Pro_Only Then
                                dg_table.Value(6, 1) = WeightToView(m_objReferenceWeight.Weight(3), False)
                                dg_table.Value(7, 1) = WeightToView(m_objReferenceWeight.Weight(4), False)
                            End If

                        Case ScaleMode.Mixed  'MIXED

                            dg_table.Value(2, 0) = Language("BirdScaleSetting_MaleRangeHeader")
                            dg_table.Value(3, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                            dg_table.Value(4, 0) = Language("BirdScaleSetting_LowRangeForMixed")

                            dg_table.Value(5, 0) = Language("BirdScaleSetting_FemaleRangeHeader")
                            dg_table.Value(6, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                            dg_table.Value(7, 0) = Language("BirdScaleSetting_LowRangeForMixed")

                            dg_table.Value(3, 1) = m_structGlobalSetting.MaleHiRangeForMixed
                            dg_table.Value(4, 1) = m_structGlobalSetting.MaleLowRangeForMixed

                            dg_table.Value(6, 1) = m_structGlobalSetting.FemaleHiRangeForMixed
                            dg_table.Value(7, 1) = m_structGlobalSetting.FemaleLowRangeForMixed


                        Case ScaleMode.FemaleMixed    'FEMALE

                            dg_table.Value(2, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                            dg_table.Value(3, 0) = Language("BirdScaleSetting_LowRangeForMixed")

                            dg_table.Value(2, 1) = m_structGlobalSetting.FemaleHiRangeForMixed
                            dg_table.Value(3, 1) = m_structGlobalSetting.FemaleLowRangeForMixed


                        Case ScaleMode.MaleMixed     'MALE

                            dg_table.Value(2, 0) = Language("BirdScaleSetting_HiRangeForMixed")
                            dg_table.Value(3, 0) = Language("BirdScaleSetting_LowRangeForMixed")

                            dg_table.Value(2, 1) = m_structGlobalSetting.MaleHiRangeForMixed
                            dg_table.Value(3, 1) = m_structGlobalSetting.MaleLowRangeForMixed

                    End Select
            End Select

            ' Reached only if every assignment above succeeded; an exception skips it.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Any failure, such as a missing reference-weight table, is shown in a message box and
            ' not rethrown, so the table is left partly filled.
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateDataGridVer5")
        End Try

    End Sub

    ''' <summary>
    ''' Reads edited values back into m_structGlobalSetting and the reference-weight table, using
    ''' the same row indices as ConvertDataFromStructureToDataTable. Times and weights come from
    ''' dg_table and range values from dg_display; AbortTransmit is not set here.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, _
                                      ByRef dg_display As DalnoMex.datagridDisplay, _
                            Optional ByRef AbortTransmit As Boolean = False)


        ' FromTimeToNum reverses the FromNumToTime conversion used when filling the table.
        m_structGlobalSetting.BeginTime = Utilities.FromTimeToNum(dg_table.Value(0, 1))
        m_structGlobalSetting.EndTime = Utilities.FromTimeToNum(dg_table.Value(1, 1))

            Select Case m_intMemoryVersion

                Case 1 To 22

                    If m_enumScaleMode = ScaleMode.Sexed Then   'SEX

                        m_structGlobalSetting.HiRangeForSexed = dg_display.Item(2, 1)
                        m_structGlobalSetting.LowRangeForSexed = dg_display.Item(3, 1)

                        ' WeightToTransmit turns the displayed weight back into the stored form
                        ' before it goes into the 1-based Weight property.
                        m_objReferenceWeight.Weight(1) = WeightToTransmit(dg_table.Value(4, 1))
                        m_objReferenceWeight.Weight(2) = WeightToTransmit(dg_table.Value(5, 1))

                    Else   'MIXED

                        ' Header rows 2 and 5 carry no value, so the male pair is read from rows
                        ' 3-4 and the female pair from rows 6-7.
                        m_structGlobalSetting.MaleHiRangeForMixed = dg_display.Item(3, 1)
                        m_structGlobalSetting.MaleLowRangeForMixed = dg_display.Item(4, 1)

                        m_structGlobalSetting.FemaleHiRangeForMixed = dg_display.Item(6, 1)
                        m_structGlobalSetting.FemaleLowRangeForMixed = dg_display.Item(7, 1)

                    End If

                Case Else

                    Select Case m_enumScaleMode

                        Case ScaleMode.Sexed   'SEX

                            m_structGlobalSetting.HiRangeForSexed = dg_display.Item(2, 1)
                            m_structGlobalSetting.LowRangeForSexed = dg_display.Item(3, 1)
                            m_objReferenceWeight.Weight(1) = WeightToTransmit(dg_table.Value(4, 1))
                            m_objReferenceWeight.Weight(2) = WeightToTransmit(dg_table.Value(5, 1))
                            ' Mirrors the display: weights 3 and 4 are stored only for types with
                            ' PP_Pro_Only set, where the reference table has four slots.
                            If PP_Pro_Only Then
                                m_objReferenceWeight.Weight(3) = WeightToTransmit(dg_table.Value(6, 1))
                                m_objReferenceWeight.Weight(4) = WeightToTransmit(dg_table.Value(7, 1))
                            End If


                        Case ScaleMode.Mixed   'MIXED

                            m_structGlobalSetting.MaleHiRangeForMixed = dg_display.Item(3, 1)
                            m_structGlobalSetting.MaleLowRangeForMixed = dg_display.Item(4, 1)

                            m_structGlobalSetting.FemaleHiRangeForMixed = dg_display.Item(6, 1)
                            m_structGlobalSetting.FemaleLowRangeForMixed = dg_display.Item(7, 1)

                        ' In the single-sex modes the one range pair sits in rows 2 and 3 and
                        ' updates only that sex's fields.
                        Case ScaleMode.FemaleMixed

                            m_structGlobalSetting.FemaleHiRangeForMixed = dg_display.Item(2, 1)
                            m_structGlobalSetting.FemaleLowRangeForMixed = dg_display.Item(3, 1)


                        Case ScaleMode.MaleMixed       'MALE

                            m_structGlobalSetting.MaleHiRangeForMixed = dg_display.Item(2, 1)
                            m_structGlobalSetting.MaleLowRangeForMixed = dg_display.Item(3, 1)

                    End Select


            End Select

    End Sub

    ''' <summary>
    ''' Routes validation to the sexed, mixed or single-sex check; any mode other than Sexed or
    ''' Mixed goes to CheckValidationForFM, whatever the memory version.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Int32, _
                                         ByVal col_num As Int32, _
                                         ByRef dg_table As DalnoMex.datagridTable)

        If m_enumScaleMode = ScaleMode.Sexed Then 'SEX

            CheckValidationForSexed(row_num, col_num, dg_table)

        ElseIf m_enumScaleMode = ScaleMode.Mixed Then 'MIXED

            CheckValidationForMixed(row_num, col_num, dg_table)

        Else 'female mixed and male mixed

            CheckValidationForFM(row_num, col_num, dg_table)

        End If

    End Sub

    ''' <summary>
    ''' Sends the base settings first and returns False if that fails. Only then are the reference
    ''' weights converted with GridToStruct and sent with the same primary and offset, so a False
    ''' result can follow a successful first send.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, _
                                           ByVal offset As System.UInt16) As Boolean
        If Not MyBase.TransmitData(Primery, offset) Then _
            Return False

        m_objReferenceWeight.CopyData(DataDirection.GridToStruct)
        If Not m_objReferenceWeight.TransmitData(Primery, offset) Then _
            Return False

        Return True

    End Function
End Class
