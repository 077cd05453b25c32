' Builds a read-only feed conversion table and chart from scale weights and from the feed and
' mortality histories passed in as related objects. InitializeTable must run first: it picks out
' the HistoryFeed and HistoryMortality objects and has each compute its offset. SetRowsAndColsNum
' caps the rows at 80 days. ConvertDataFromStructureToDataTable then fills each row with the day,
' the average weight, the daily feed and a ratio of cumulative feed to weight. LoadChart plots a
' copy of that table with non-numeric ratios set to zero.
Imports DalnoMex

Public Class FeedConversion
    Inherits ScaleHistory

    ''' <summary>
    ''' Set only in InitializeTable. If no HistoryMortality is among the related objects it stays
    ''' Nothing, and the ratio step falls into the catch at the first row whose weight is non-zero.
    ''' </summary>
    Private _HistoryMortality As HistoryMortality
    ''' <summary>
    ''' The same holds for HistoryFeed: without it, the feed column falls into the catch before any
    ''' running total is built.
    ''' </summary>
    Private _HistoryFeed As HistoryFeed

    Public Sub New()
        _ShowColumnsHeader = True
        select_last_row = True
        m_intTableCommandID = 96
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'finding the needed objects out of the related objects
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "HistoryMortality"
                    _HistoryMortality = _RelatedObjects(i)
                    ' Each history computes its offset once, here as it is attached, before any
                    ' conversion reads rows from it.
                    _HistoryMortality.Efficiency_CalculateOffset()

                Case "HistoryFeed"
                    _HistoryFeed = _RelatedObjects(i)
                    _HistoryFeed.Efficiency_CalculateOffset()
            End Select


        Next


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim col As Integer
        For col = 0 To m_intTableTotalColumns - 1
            ' Headers come from language keys with the column index appended, from
            ' PP_P_Feed_Conversion0 to PP_P_Feed_Conversion3.
            dg_display.TheDataGrid.Columns(col).HeaderText = Language("PP_P_Feed_Conversion" & col)
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter

        Next

        ' Weight column precision depends on the unit: two decimals for decagrams and three for
        ' any other unit.
        If WeightUnit = WeightUnits.decagram Then
            dg_display.ColumnFormat(1) = "{0:0.00}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.000}"
        End If

        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0.00}"

        ' The whole grid is read-only, which is why UpdateStruct and ValueValidation do nothing in
        ' this class.
        dg_display.TheDataGrid.ReadOnly = True


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4


        ' One row per growth day, capped at 80; a growth day of 0 gives an empty table.
        If m_intGrowthDay > 80 Then
            m_intTableTotalRows = 80
        Else
            m_intTableTotalRows = m_intGrowthDay
        End If


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        ' Indexes run 0 to m_intTableTotalRows; index 0 stays unused and w_acc(n) holds feed
        ' summed over days 1 to n. Being Double, each running total keeps its fractional part.
        Dim w_acc(m_intTableTotalRows) As Double


        For i = 0 To m_intTableTotalRows - 1
            ' Each row takes the result of a separate call to increase on the start day, so the
            ' day labels follow whatever successive calls return.
            dg_table(i, 0, -1) = increase(m_intStartDayToDisplay)
        Next


        Try
            ' SEXED mode averages two scales read at day i + 1 and passes zeros for the other two,
            ' which Scale_Math_FC leaves out of the count. Otherwise four devices read at index i
            ' are converted to view units first.
            If m_enumScaleMode = ScaleMode.SEXED Then
                For i = 0 To m_intTableTotalRows - 1

                    dg_table(i, 1, -1) = Scale_Math_FC(GetWeight_SEXED(i + 1, Sexed_Devices.Scale_1), GetWeight_SEXED(i + 1, Sexed_Devices.Scale_2), 0, 0)
                Next
            Else
                For i = 0 To m_intTableTotalRows - 1

                    dg_table(i, 1, -1) = Scale_Math_FC(WeightToViewNoFormat(GetWeight_MIXED(i, Mixed_Devices.Female_1)),
                                                       WeightToViewNoFormat(GetWeight_MIXED(i, Mixed_Devices.Female_2)),
                                                       WeightToViewNoFormat(GetWeight_MIXED(i, Mixed_Devices.Male_1)),
                                                       WeightToViewNoFormat(GetWeight_MIXED(i, Mixed_Devices.Male_2)))

                Next

            End If


            'Feed conversion (FCR)
            For i = 1 To m_intTableTotalRows

                ' Feed is placed in the cell in view units. The running total below reads it back
                ' with Val, so it sums the values as shown.
                dg_table(i - 1, 2, -1) = WeightToView(_HistoryFeed(i - 1).Daily_Feed(0), False)

                If i > 1 Then

                    ' Example: daily feed of 2.5, 3.0 and 3.5 gives w_acc(1) to w_acc(3) = 2.5,
                    ' 5.5 and 9.0.
                    w_acc(i) = w_acc(i - 1) + Val(dg_table(i - 1, 2, -1))
                Else

                    w_acc(i) = Val(dg_table(i - 1, 2, -1))
                End If
            Next

            For i = 0 To m_intTableTotalRows - 1
                ' A zero or unparsable weight shows the not-available text instead of dividing by
                ' it.
                If Val(dg_table(i, 1, -1)) = 0 Then
                    dg_table(i, 3, -1) = Language("PP_na")
                Else
                    ' The ratio is the cumulative feed up to this day divided by Update(0) of the
                    ' same mortality row times the average weight; e.g. 9.0 / (100 * 0.045) = 2.0.
                    dg_table(i, 3, -1) = w_acc(i + 1) / ((_HistoryMortality(i)).Update(0) * Val(dg_table(i, 1, -1)))
                End If

            Next

        Catch ex As Exception
            ' Any failure, such as a missing history object, is only logged; cells filled before
            ' it keep their values.
            Debug.WriteLine(ex.ToString())
        End Try

    End Sub

    Private Function Scale_Math_FC(ByVal Weight1 As Single, ByVal Weight2 As Single, ByVal Weight3 As Single, ByVal Weight4 As Single) As Single

        Dim Weight As Single = 0
        Dim num_scales As Single = 0

        ' Summing signs counts each positive weight as one and each zero as none; a negative
        ' weight subtracts one.
        num_scales = Math.Sign(Weight1) + Math.Sign(Weight2) + Math.Sign(Weight3) + Math.Sign(Weight4)

        If num_scales = 0 Then
            Return 0
        Else
            ' Example: 1.2, 1.4, 0 and 0 give a count of 2 and an average of 1.3. All zeros return
            ' 0 before any division.
            Weight = ((Weight1 + Weight2 + Weight3 + Weight4) / (num_scales))

            Return Weight
        End If
    End Function

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)


    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim chart_table As DataTable
        chart_table = New DataTable
        chart_table = dg_table.GetDataTable.Copy


        For row_num As Integer = 0 To chart_table.Rows.Count - 1
            ' Ratio cells holding the not-available text are set to 0 only on the copy, so the
            ' chart gets numbers while the grid keeps its text.
            If Not IsNumeric(chart_table.Rows(row_num)(3)) Then
                chart_table.Rows(row_num)(3) = 0
            End If
        Next


        m_objChart = New ZalviNo.Chart(chart_table, form_title, file_path, TableCaption, CHART_TYPE._FeedConversion, CHART_LEGEND_POS.OUTER)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        ' Series index 1 is given the secondary Y axis type so it is scaled apart from the others.
        m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, {1})


        Return True

    End Function

    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        ' Hands the current scale mode back through the ByRef argument, narrowed to Byte.
        param = m_enumScaleMode
    End Sub
End Class
