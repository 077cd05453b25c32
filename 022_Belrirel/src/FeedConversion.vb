' Builds a read-only feed conversion table of up to 80 growth days and charts it, using the
' inherited scale weights together with feed and mortality history objects. InitializeTable must
' run first so that both histories are found. SetRowsAndColsNum then fixes the row count that
' ConvertDataFromStructureToDataTable fills. The scale mode decides which weight source is read,
' and LoadChart draws a copy of the filled table.
Imports DalnoMex

Public Class FeedConversion
    Inherits ScaleHistory

    ''' <summary>
    ''' Set only by InitializeTable. ConvertDataFromStructureToDataTable reads it without checking,
    ''' so it must be found first.
    ''' </summary>
    Private m_objHisMortality As HistoryMortality
    Private m_objHisFeed As HistoryFeed
    Public Sub New()
        _ShowColumnsHeader = True
        select_last_row = True
    End Sub

    ''' <summary>
    ''' Chooses the weight source in ConvertDataFromStructureToDataTable, and is the value that
    ''' UpdateVariables hands out.
    ''' </summary>
    Public Property BirdScaleMode As ScaleMode
        Get
            Return m_enumScaleMode
        End Get
        Set(ByVal value As ScaleMode)
            m_enumScaleMode = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'look for the objects of the mortality and feed history
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType().Name
                Case "HistoryMortality"
                    m_objHisMortality = _RelatedObjects(i)

                Case "HistoryFeed"
                    m_objHisFeed = _RelatedObjects(i)
            End Select
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_count As Integer

        ' Header keys are the prefix plus the column index, so column 2 reads
        ' "PPE_Feed_Conversion2".
        For col_count = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(col_count).HeaderText = Language("PPE_Feed_Conversion" & col_count)
            dg_display.ColumnAlignment(col_count) = DataGridViewContentAlignment.MiddleCenter
        Next

        If WeightUnit = WeightUnits.KILOGRAM Then
            dg_display.ColumnFormat(1) = "{0:0.00}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.000}"
        End If

        ' Column 2 holds daily feed as whole numbers, and column 3 holds the conversion ratio to
        ' two decimals.
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0.00}"

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 4

        ' Rows follow the growth day but stop at 80. For example, day 95 gives 80 rows and day 30
        ' gives 30.
        If m_intGrowthDay > 80 Then
            m_intTableTotalRows = 80
        Else
            m_intTableTotalRows = m_intGrowthDay
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim index As Integer
        ' Index 0 is left unused so temp_feed(k) holds cumulative feed through day k. Daily feed
        ' 10, 12, 15 gives 10, 22, 37. The values go into Double, so fractions are kept.
        Dim temp_feed(m_intTableTotalRows) As Double

        ' Column 0 is the 1-based day number for each row.
        For index = 0 To m_intTableTotalRows - 1
            dg_table.Item(index, 0) = index + 1
        Next

        If m_enumScaleMode = ScaleMode.SEXED Then
            For index = 0 To m_intTableTotalRows - 1
                dg_table.Item(index, 1) = WeightToViewNoFormat(Me(index, 
                                                                       Sexed_Devices.Average).Weight)
            Next
        Else
            For index = 0 To m_intTableTotalRows - 1
                dg_table.Item(index, 1) = WeightToViewNoFormat(GetMixedData(index, 
                                                                  Mixed_Devices.Average).Weight)
            Next
        End If

        ' The loop counter is 1-based so that it lines up with temp_feed, while the grid row and
        ' feed history use counter - 1. Feed is read back from the grid with Val, so it is summed
        ' in display units.
        For index = 1 To m_intTableTotalRows
            dg_table.Item(index - 1, 2) = WeightToViewNoFormat(m_objHisFeed.his_feed(index - 1).Daily_Feed(0))
            If index > 1 Then
                temp_feed(index) = temp_feed(index - 1) + Val(dg_table.Item(index - 1, 2))
            Else
                temp_feed(index) = Val(dg_table.Item(index - 1, 2))
            End If
        Next

        For index = 0 To m_intTableTotalRows - 1
            ' A zero or unparsable weight would make the divisor zero, so the row shows the
            ' localized "n/a" text instead.
            If Val(dg_table.Item(index, 1)) = 0 Then
                dg_table.Item(index, 3) = Language("PP_na")
            Else
                ' Cumulative feed through this day divided by the day's mortality Update(0) times
                ' the average weight. For example, cumulative 37, Update(0) 100 and weight 0.5
                ' give 37 / 50 = 0.74.
                dg_table.Item(index, 3) = temp_feed(index + 1) / (m_objHisMortality.his_mortality(index).Update(0) * Val(dg_table.Item(index, 1)))
            End If
        Next

    End Sub
    Private Function Scale_Math_FC(ByVal Weight1 As Single,
                           ByVal Weight2 As Single,
                           ByVal Weight3 As Single,
                           ByVal Weight4 As Single) As Single
        Dim answer As Single = 0
        Dim divide As Single

        ' The sum of signs is the count of positive inputs minus the count of negative ones. With
        ' non-negative weights it counts the non-zero ones, so 2, 0, 4, 0 averages to 6 / 2 = 3.
        divide = Math.Sign(Weight1) + Math.Sign(Weight2) + Math.Sign(Weight3) + Math.Sign(Weight4)

        If divide = 0 Then
            Return 0
        Else
            answer = (Weight1 + Weight2 + Weight3 + Weight4) / divide
            Return answer
        End If

    End Function

    ''' <summary>
    ''' The grid is set read-only, so nothing is written back.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
                                      ByRef dg_display As datagridDisplay,
                             Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer,
                                         col_num As Integer,
                                         ByRef dg_table As datagridTable)
        'do nothing
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim table As New DataTable
        Dim row_num As Integer

        ' Copy keeps the grid's own table unchanged while the text cells in column 3 are replaced
        ' with 0 for charting.
        table = dg_table.GetDataTable.Copy

        For row_num = 0 To table.Rows.Count - 1
            If Not IsNumeric(table.Rows(row_num).Item(3)) Then
                table.Rows(row_num).Item(3) = 0
            End If
        Next

        m_objChart = New ZalviNo.Chart(table, form_title, file_path, TableCaption, 18, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.AddAreasToChart(1)
        m_objChart.ShowChart()

        ' Puts the series at index 1 on the secondary Y axis.
        m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, New Integer() {1})

        Return True

    End Function

    Public Overrides Sub UpdateVariables(ByRef param As Byte)

        ' Passes the current scale mode out to the caller as a byte.
        param = m_enumScaleMode

    End Sub

End Class
