' Holds one feed calibration factor as a Single, moves it through conv_buf in CopyData, and shows
' it in a read-only grid of two rows and two columns. The Configuration object handed over in
' InitializeTable drives the captions. Its FeedMethod, cast to Feed_Method, picks the row texts
' both when the display is set up and when the data table is filled. InitializeTable must
' therefore receive a Configuration before PrepareGridForDisplay or
' ConvertDataFromStructureToDataTable run, or m_objConfiguration is still Nothing when they read
' FeedMethod. Only table version 1 is handled.
Imports DalnoMex

Public Class CalibrationFeedPulseRatio

    Inherits SolnoLio.cAC2000Table

    Structure Calib_FeedPulse_Struct
        Dim Feed_Factor As Single
    End Structure

    Private m_structFeed_factor As Calib_FeedPulse_Struct
    Private Const COL1 As Integer = 1
    Private m_objConfiguration As Configuration

    ''' <summary>
    ''' FeedMethod values are cast straight onto these members, so 0 means pulse and 1 means time,
    ''' and any other number matches neither.
    ''' </summary>
    Private Enum Feed_Method As Integer
        Pulse = 0
        Time = 1
    End Enum

    Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.CalibrationFeedPulseRatio
    End Sub

    ''' <summary>
    ''' Related objects are matched by their runtime type name, so only an object whose class is
    ''' named exactly Configuration is kept; if several match, the last one wins.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name()
                Case "Configuration"
                    m_objConfiguration = DirectCast(_RelatedObjects.Item(i), Configuration)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    ''' <summary>
    ''' The factor is the only element, converted starting at offset 1 of conv_buf in the byte order
    ''' given by IsBigEndian.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim Offset As Integer = 1

        Utilities.ElementConverter(conv_buf, m_structFeed_factor.Feed_Factor, data_direction, Offset, IsBigEndian)

    End Sub

    ''' <summary>
    ''' For any version other than 1 the function reaches its end without Return and so yields
    ''' False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("Ac2_CalibrationFeedPR_Col1"))
        dg_display.Item(0, 0) = CStr(Language.Item("Ac2_CalibrationFeedPR_Row0"))
        dg_display.Item(1, 0) = CStr(Language.Item("Ac2_CalibrationFeedPR_Row1"))

        ' With Time the second row caption is swapped for the time variant; Pulse and unknown
        ' values keep the caption set above.
        Dim m_eFeedMethod As Feed_Method = CType(m_objConfiguration.FeedMethod, Feed_Method)
        Select Case m_eFeedMethod

            Case Feed_Method.Time
                dg_display.Item(1, 0) = CStr(Language.Item("Ac2_CalibrationFeedPR_Row1_2"))
        End Select

        ' Shows the factor with three decimals, so 1.23456 appears as 1.235.
        dg_display.CellFormat(1, 1) = "{0:0.000}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        Dim m_eFeedMethod As Feed_Method = CType(m_objConfiguration.FeedMethod, Feed_Method)
        Select Case m_eFeedMethod

            Case Feed_Method.Pulse
                dg_table(0, COL1) = CStr(Language.Item("Pulse_Test_Col_Header"))

            Case Feed_Method.Time
                dg_table(0, COL1) = CStr(Language.Item("Time"))

            ' A FeedMethod outside 0 and 1 puts the Error text into the first row instead of
            ' failing.
            Case Else
                dg_table(0, COL1) = CStr(Language.Item("Error"))
        End Select


        dg_table(1, COL1) = m_structFeed_factor.Feed_Factor

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dt As New DataTable
        ' The chart gets its own copy of the rows rather than sharing the grid's DataTable.
        dt = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, TableCaption, 35)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

End Class
