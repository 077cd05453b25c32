''' <summary>
''' Holds 80 days of feed history for three scales, converts it between the controller's byte buffer
''' and his_feed, and shows it as a read-only grid and a chart. CopyData fills his_feed.
''' SetRowsAndColsNum sizes the grid and sets first_day from the growth day.
''' ConvertDataFromStructureToDataTable then fills each row with the three feeds and their
''' day-to-day percent changes, and LoadChart plots the feed columns. The copy, sizing and grid
''' steps act only when Table_Version is 6. The Time object that InitializeTable picks out must be
''' present before the grid is filled, because today's change is projected from it.
''' </summary>
Public Class HistoryFeed
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' struct that holds history feed data
    ''' </summary>
    ''' <remarks></remarks>
    Friend his_feed(79) As HistoryFeed_struct

    ''' <summary>
    ''' Related Time object kept by InitializeTable; UpdateDataGridVer6 refreshes it and divides by
    ''' its GetTime to project today's partial feed to a whole day.
    ''' </summary>
    Private m_Time As Time

    ''' <summary>
    ''' Day offset of the first stored row: 0 while the growth day is 80 or less, otherwise the
    ''' growth day minus 80, so row labels end at the growth day.
    ''' </summary>
    Private first_day As Int16

    ''' <summary>
    ''' class constructor
    ''' </summary>
    ''' <remarks>initializes base class members</remarks>
    Public Sub New()
        m_intTableCommandID = &H56
        _ShowColumnsHeader = True
        ' Every record is initialized before its size is taken and before CopyData writes into it.
        For index As Integer = 0 To 79
            his_feed(index).Initialize()
        Next
        select_last_row = True
        struct_size = Len(his_feed(0))
        m_intRecordSize = struct_size
    End Sub


    ''' <summary>
    ''' tables initialization
    ''' </summary>
    ''' <param name="TablePreferncesSet"></param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Scans the related objects by runtime type name and keeps the one named Time; if none
        ' matches, m_Time stays Nothing.
        For c As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(c).GetType.Name
                Case "Time"
                    m_Time = _RelatedObjects(c)

            End Select

        Next

    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Only table version 6 is converted; for any other version his_feed is left as it is.
        If MyBase.Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Try
            ' c starts at 1 and is passed to every converter call. The call order fixes the buffer
            ' layout: record 0 feeds for scales 0, 1 and 2, then record 1, and so on through all
            ' 80 records.
            Dim c As Integer = 1
            For index As Integer = 0 To 79
                DalnoMex.Utilities.ElementConverter(conv_buf, his_feed(index).Daily_Feed(0), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_feed(index).Daily_Feed(1), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_feed(index).Daily_Feed(2), data_direction, c, MyBase.IsBigEndian)

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryFeed::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        If (MyBase.Table_Version = 6) Then
            Return Me.DisplayDataGridVer6(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try

            Dim c As Integer

            ' Header text is looked up by appending the column index to the key, from
            ' PPE_His_Feed0 to PPE_His_Feed6 for the seven columns.
            For c = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(c).HeaderText = Language("PPE_His_Feed" & c)
                dg_display.ColumnAlignment(c) = DataGridViewContentAlignment.MiddleCenter
            Next


            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            ' Steps c over 1, 3 and 5 and formats both c and c+1, so columns 1 to 6, which hold
            ' the feeds and the percent changes, show as whole numbers.
            For c = 1 To m_intTableTotalColumns - 1 Step 2
                dg_display.ColumnFormat(c) = "{0:0}"
                dg_display.ColumnFormat(c + 1) = "{0:0}"
            Next


            Return True


        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryFeed::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If (MyBase.Table_Version = 6) Then
            Call Me.SetRowsAndColsNumVer6()
        End If
    End Sub

    Private Sub SetRowsAndColsNumVer6()
        Try

            m_intTableTotalRows = SetRowsNumber()
            ' Seven columns: the day, then a feed and a percent change for each of the three
            ' scales.
            m_intTableTotalColumns = 7

        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryFeed::SetRowsAndColsNumVer1")
        End Try
    End Sub


    Private Function SetRowsNumber() As Integer
        Try
            Dim row_cnt As Integer
            ' Caps the rows at the 80 stored records. For example, growth day 95 gives 80 rows and
            ' first_day 15, so labels run from 16 to 95; growth day 30 gives 30 rows and first_day
            ' 0.
            If m_intGrowthDay > 80 Then
                row_cnt = 80
            Else
                ' A growth day of zero or less is raised to 1 in the shared field itself, so one
                ' row is still shown.
                If m_intGrowthDay <= 0 Then
                    m_intGrowthDay = 1
                End If
                row_cnt = m_intGrowthDay
            End If
            first_day = 0
            If m_intGrowthDay > 80 Then
                first_day = m_intGrowthDay - 80
            End If
            Return row_cnt
        Catch ex As Exception
            MessageBox.Show(ex.Message, "cHisTable::SetRowsNumber")
        End Try
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 6 Then
            Call Me.UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Try
            Dim row_index As Integer
            Dim index As Integer
            Dim current_time As Integer
            Dim precent As Integer
            Dim prev_feed As Single = 0

            ' Refreshes the controller's time before GetTime is used in the projections for
            ' today's row.
            m_Time.ReadData(CByte(m_intControllerID), 0)
            m_Time.CopyData(DalnoMex.DataDirection.FromByteArrayToStructure)


            For row_index = 1 To m_intTableTotalRows

                ' Row label is the day number, shifted by first_day once more than 80 days have
                ' passed.
                dg_table(row_index - 1, 0) = (row_index + first_day)
                dg_table(row_index - 1, 1) = String.Format("{0:0}", Me.WeightToViewNoFormat(his_feed(row_index - 1).Daily_Feed(0)))
                dg_table(row_index - 1, 3) = String.Format("{0:0}", Me.WeightToViewNoFormat(his_feed(row_index - 1).Daily_Feed(1)))
                dg_table(row_index - 1, 5) = String.Format("{0:0}", Me.WeightToViewNoFormat(his_feed(row_index - 1).Daily_Feed(2)))

                ' The first row has no previous day to compare with, so all three change columns
                ' show the not-available text.
                If row_index = 1 Then
                    For index = 2 To 6 Step 2
                        dg_table(0, index) = Language("PP_na")
                    Next
                Else

                    '------------------------------------------------------------ Scale 1 ------------------------------------------------------
                    If dg_table(row_index - 2, 1) = 0 Then
                        ' Reached when the previous row's scale 1 feed cell is 0; the change would
                        ' divide by that day's feed, so not-available is shown instead.
                        dg_table(row_index - 1, 2) = Language("PP_na")
                    Else
                        ' For today's row with a nonzero feed, the feed is scaled by 1440, the
                        ' minutes in a day, divided by m_Time.GetTime. For example, feed 500 with
                        ' GetTime 720 gives 1000; against 800 the day before, precent is 125 and
                        ' 25 is shown. Both results are Integers, so fractions are rounded.
                        If m_intGrowthDay = row_index + first_day And his_feed(row_index - 1).Daily_Feed(0) <> 0 Then
                            current_time = (his_feed(row_index - 1).Daily_Feed(0) * 1440) / m_Time.GetTime
                            precent = (current_time / his_feed(row_index - 2).Daily_Feed(0)) * 100
                            dg_table(row_index - 1, 2) = precent - 100
                        Else
                            ' Rows past the growth day show not-available.
                            If m_intGrowthDay < row_index Then
                                dg_table(row_index - 1, 2) = Language("PP_na")
                            Else
                                ' Finished days show the plain percent change from the previous
                                ' day; for example, 880 after 800 gives 10.
                                dg_table(row_index - 1, 2) = (his_feed(row_index - 1).Daily_Feed(0) - his_feed(row_index - 2).Daily_Feed(0)) / his_feed(row_index - 2).Daily_Feed(0) * 100
                            End If
                        End If
                    End If

                    '-----------------------------------------------------------Scale 2-------------------------------------------------------

                    If dg_table(row_index - 2, 3) = 0 Then
                        dg_table(row_index - 1, 4) = Language("PP_na")
                    Else
                        ' Scale 2 follows the scale 1 rules, using Daily_Feed(1), feed column 3
                        ' and change column 4.
                        If m_intGrowthDay = row_index + first_day And his_feed(row_index - 1).Daily_Feed(1) <> 0 Then
                            current_time = (his_feed(row_index - 1).Daily_Feed(1) * 1440) / m_Time.GetTime
                            precent = (current_time / his_feed(row_index - 2).Daily_Feed(1)) * 100
                            dg_table(row_index - 1, 4) = precent - 100

                        Else
                            If m_intGrowthDay < row_index Then
                                dg_table(row_index - 1, 4) = Language("PP_na")
                            Else
                                dg_table(row_index - 1, 4) = (his_feed(row_index - 1).Daily_Feed(1) - his_feed(row_index - 2).Daily_Feed(1)) / his_feed(row_index - 2).Daily_Feed(1) * 100
                            End If
                        End If
                    End If

                    '-----------------------------------------------------------Scale 3-------------------------------------------------------

                    If dg_table(row_index - 2, 5) = 0 Then
                        dg_table(row_index - 1, 6) = Language("PP_na")
                    Else
                        ' Scale 3 follows the same rules, using Daily_Feed(2), feed column 5 and
                        ' change column 6.
                        If m_intGrowthDay = row_index + first_day And his_feed(row_index - 1).Daily_Feed(2) <> 0 Then

                            current_time = (his_feed(row_index - 1).Daily_Feed(2) * 1440) / m_Time.GetTime
                            precent = (current_time / his_feed(row_index - 2).Daily_Feed(2)) * 100
                            dg_table(row_index - 1, 6) = precent - 100
                        Else
                            If m_intGrowthDay < row_index Then
                                dg_table(row_index - 1, 6) = Language("PP_na")
                            Else
                                dg_table(row_index - 1, 6) = (his_feed(row_index - 1).Daily_Feed(2) - his_feed(row_index - 2).Daily_Feed(2)) / his_feed(row_index - 2).Daily_Feed(2) * 100
                            End If
                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryFeed::UpdateDataGridVer1")
        End Try
    End Sub


    ''' <summary>
    ''' Left empty because DisplayDataGridVer6 sets the grid read-only, so there are no edits to
    ''' write back or validate.
    ''' </summary>
    Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim MyDataTable As New DataTable
        MyDataTable = dg_table.GetDataTable.Copy
        ' Drops the three change columns so that only the day and the feeds are charted. Removing
        ' index 2 drops column 2; index 3 is then former column 4, and index 4 is then former
        ' column 6. This leaves columns 0, 1, 3 and 5.
        MyDataTable.Columns.RemoveAt(2)
        MyDataTable.Columns.RemoveAt(3)
        MyDataTable.Columns.RemoveAt(4)
        m_objChart = New ZalviNo.Chart(MyDataTable, form_title, file_path, Me.TableCaption, 13, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False

        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

End Class
