' Shows the feed scale hot key view for a setup with a variable number of line hopper valves. It
' covers the line, the weights, the stage, the silo auger, the current and next line hopper for
' delivery with their state and remaining time, and one weight per line hopper. InitializeTable
' must run first, because it reads the valve count and sizes the weights array and the record size
' from it. PrepareGridForDisplay keeps the display so ConvertDataFromStructureToDataTable can
' color the hopper header row; that method fills the fixed rows 0 to 5 and splits the hopper
' weights over two label/value column pairs from row 6.
Imports DalnoMex
Imports SolnoLio
Public Class HK_FeedScaleBre_Advance
    Inherits cPlatinumProTable

    ''' <summary>
    ''' A class whose weights array is sized when it is constructed.
    ''' </summary>
    Public Class HK_FeedScaleStruct
        Public LineHoppersWeights() As Single
        Public FeedScaleWeight As Single
        Public InterHopperWeight As Single

        Public CurrentRemainingInterHopperEmptyingTime As UInt32
        Public CurrLineHopperRemainingDeliveryLastBatchTimeInSec As UInt32
        Public CurrLineHopperRemainingInsertingFeedGapTimeInSec As UInt32

        Public NextLRemainingInterHopperEmptyingTime As UInt32
        Public NextLineHopperRemainingDeliveryLastBatchTimeInSec As UInt32
        Public NextLineHopperRemainingInsertingFeedGapTimeInSec As UInt32

        Public RemainingFillingAllLineHoppersTimeInSec As UInt32

        Public ActiveLine As Byte
        Public ActiveSiloAuger As Byte
        Public ActiveLineHopperValveForFilling As Byte
        Public CurrLineHopperForDelivery As Byte ' 0xFF - None;  0 - The First Line Hopper .....
        Public NextLineHopperForDelivery As Byte ' 0xFF - None;  0 - The First Line Hopper .....
        Public Stage_Primary As Byte
        Public Stage_Secondary As Byte

        Public CurrentDeliveryState As FEED_DELIVERY_STATE
        Public NextDelivery_State As FEED_DELIVERY_STATE

        Public IsFeedScaleValveOn As Boolean
        Public IsExistAlarmActive As Boolean

        Public Sub New(ByVal TotalHopper)
            ' ReDim takes an upper bound, so the caller passes the count minus one: with 24
            ' valves, New(23) gives indices 0 to 23.
            ReDim LineHoppersWeights(CInt(TotalHopper))
        End Sub
    End Class

    Private m_structHK As HK_FeedScaleStruct
    Private m_intTotalLineHopperValve As Byte
    Private m_dsply As datagridDisplay

    Sub New()
        ' The record size is not set here; it depends on the valve count and is computed in
        ' InitializeTable.
        m_intTableCommandID = 299
        Me._ShowColumnsHeader = False


    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' This runs only after the base initialization. CByte raises an overflow error if the
        ' group reports more than 255 valves.
        m_intTotalLineHopperValve = CByte(m_objDevicesGroupsManager.MaxDevicesInGroup("LineHopperValve", TypeOfIO.Output))
        m_structHK = New HK_FeedScaleStruct(m_intTotalLineHopperValve - 1)

        m_intRecordSize = Utilities.sizeof(m_structHK)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Keeps the display in m_dsply so ConvertDataFromStructureToDataTable can style row 5;
        ' until this runs, that styling is skipped. Columns 0 and 2 hold labels (left), and
        ' columns 1 and 3 hold values (centered).
        m_dsply = dg_display
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        ' Cells (3,1) and (3,3) get a one-decimal format, so a numeric 42 would show as 42.0.
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(3, 3) = "{0:0.0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' The four columns form two label/value pairs. The 18 rows are six fixed rows (0 to 5)
        ' plus twelve hopper rows, which is room for 24 valves across both pairs.
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 18
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If m_dsply IsNot Nothing Then
            ' Row 5 is the header band of the hopper list: purple, with white centered text in the
            ' two label cells.
            m_dsply.TheDataGrid.Rows(5).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            m_dsply.TheDataGrid.Rows(5).Cells(2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            m_dsply.RowColor(5) = Color.MediumPurple
            m_dsply.TheDataGrid.Rows(5).Cells(0).Style.ForeColor = Color.White
            m_dsply.TheDataGrid.Rows(5).Cells(2).Style.ForeColor = Color.White
        End If

        dg_table(0, 0) = Language("m_structHK_FeedScaleBre.Line")
        dg_table(1, 0) = Language("m_structHK_FeedScaleBre.FS_Weight")
        dg_table(2, 0) = Language("m_structHK_FeedScaleBre.FS_State")

        dg_table(0, 2) = Language("m_structHK_FeedScaleBre.Silo")
        dg_table(1, 2) = Language("m_structHK_FeedScaleBre.Hopper_W")
        dg_table(2, 2) = Language("m_structHK_FeedScaleBre.LineHopper")

        dg_table(3, 0) = Language("FeedScaleBreHeader1")
        dg_table(4, 0) = Language("FeedScaleBreHeader2")

        dg_table(5, 0) = Language("PP_LineHopper")
        ' The range captions are fixed text and do not follow the actual valve count.
        dg_table(5, 1) = "1 - 12"
        dg_table(5, 2) = Language("PP_LineHopper")
        dg_table(5, 3) = "13 - 24"

        ' Indices are zero-based in the record and shown one-based: ActiveLine 0 displays 1, and
        ' &HFF shows as dashes.
        If m_structHK.ActiveLine = -1 Or m_structHK.ActiveLine = &HFF Then
            dg_table(0, 1) = "- - -"
        Else
            dg_table(0, 1) = m_structHK.ActiveLine + 1
        End If

        dg_table(1, 1) = WeightToViewHotKey(m_structHK.FeedScaleWeight)

        Dim Primary As String
        Dim Secondary As String

        ' Stage values are shown raw, not shifted by one; for example, primary 3 with secondary
        ' &HFF gives "3 / - - -".
        If m_structHK.Stage_Primary = &HFF Then
            Primary = "- - -"
        Else
            Primary = m_structHK.Stage_Primary
        End If
        If m_structHK.Stage_Secondary = &HFF Then
            Secondary = "- - -"
        Else
            Secondary = m_structHK.Stage_Secondary
        End If

        dg_table(2, 1) = Primary & " / " & Secondary


        If m_structHK.ActiveSiloAuger = -1 Or m_structHK.ActiveSiloAuger = &HFF Then
            dg_table(0, 3) = "- - -"
        Else
            dg_table(0, 3) = m_structHK.ActiveSiloAuger + 1
        End If

        dg_table(1, 3) = WeightToViewHotKey(m_structHK.InterHopperWeight)

        ' Same rule as the line: 0xFF means none, and 0 (the first valve) shows as 1.
        If m_structHK.ActiveLineHopperValveForFilling = &HFF Then
            dg_table(2, 3) = "- - -"
        Else
            dg_table(2, 3) = m_structHK.ActiveLineHopperValveForFilling + 1
        End If

        ' &HFF means there is no current hopper and blanks all three cells. Otherwise + binds
        ' tighter than &, so index 0 shows as #:1, and the state label key is FEED_DELIVERY
        ' followed by the numeric state.
        Select Case m_structHK.CurrLineHopperForDelivery
            Case &HFF
                dg_table(3, 1) = "- - -"
                dg_table(3, 2) = ""
                dg_table(3, 3) = ""
            Case Else
                dg_table(3, 1) = "#:" & m_structHK.CurrLineHopperForDelivery + 1
                dg_table(3, 2) = Language("FEED_DELIVERY" & CByte(m_structHK.CurrentDeliveryState))

                ' Column 3 shows the remaining-time counter that matches the state: inter hopper
                ' emptying, the last batch during flushing, or feed gap insertion. The four
                ' waiting states listed first show blank, and any other state writes nothing to
                ' that cell.
                Select Case m_structHK.CurrentDeliveryState
                    Case FEED_DELIVERY_STATE.OPEN_SILO_AUGER_STATE, FEED_DELIVERY_STATE.WAIT_FOR_LOADERS_TO_STABIL_WEIGHT, FEED_DELIVERY_STATE.PRE_INSERTING_FEED_GAP_T_STATE, FEED_DELIVERY_STATE.FREE_PASS_STAGE
                        dg_table(3, 3) = ""
                    Case FEED_DELIVERY_STATE.WAIT_FOR_INTER_HOPPER_EMPTYING_STATE
                        dg_table(3, 3) = m_structHK.CurrentRemainingInterHopperEmptyingTime
                    Case FEED_DELIVERY_STATE.FLUSHING
                        dg_table(3, 3) = m_structHK.CurrLineHopperRemainingDeliveryLastBatchTimeInSec
                    Case FEED_DELIVERY_STATE.INSERTING_FEED_GAP_STATE
                        dg_table(3, 3) = m_structHK.CurrLineHopperRemainingInsertingFeedGapTimeInSec
                End Select

        End Select


        ' Mirrors the current-hopper block, using the Next fields and row 4.
        Select Case m_structHK.NextLineHopperForDelivery
            Case &HFF
                dg_table(4, 1) = "- - -"
                dg_table(4, 2) = ""
                dg_table(4, 3) = ""
            Case Else
                dg_table(4, 1) = "#:" & m_structHK.NextLineHopperForDelivery + 1
                dg_table(4, 2) = Language("FEED_DELIVERY" & CByte(m_structHK.NextDelivery_State))

                Select Case m_structHK.NextDelivery_State
                    Case FEED_DELIVERY_STATE.OPEN_SILO_AUGER_STATE, FEED_DELIVERY_STATE.WAIT_FOR_LOADERS_TO_STABIL_WEIGHT, FEED_DELIVERY_STATE.PRE_INSERTING_FEED_GAP_T_STATE, FEED_DELIVERY_STATE.FREE_PASS_STAGE
                        dg_table(4, 3) = ""
                    Case FEED_DELIVERY_STATE.WAIT_FOR_INTER_HOPPER_EMPTYING_STATE
                        dg_table(4, 3) = m_structHK.NextLRemainingInterHopperEmptyingTime
                    Case FEED_DELIVERY_STATE.FLUSHING
                        dg_table(4, 3) = m_structHK.NextLineHopperRemainingDeliveryLastBatchTimeInSec
                    Case FEED_DELIVERY_STATE.INSERTING_FEED_GAP_STATE
                        dg_table(4, 3) = m_structHK.NextLineHopperRemainingInsertingFeedGapTimeInSec
                End Select
        End Select

        ' The left column takes the larger half when the count is odd. With 24 valves
        ' both loops run 0 to 11: the left column shows hoppers 1 to 12 from indices 0 to 11, and
        ' the right column shows hoppers 13 to 24 from indices 12 to 23.
        Dim counter As Double
        Dim half As Integer = (CInt(m_intTotalLineHopperValve) + 1) \ 2
        For counter = 0 To half - 1
            dg_table(6 + counter, 0) = Language("PP_LineHopper") & " " & (counter + 1)
            dg_table(6 + counter, 1) = WeightToViewHotKey(m_structHK.LineHoppersWeights(counter))
        Next

        ' The right column gets the rest: with 5 valves, half is 3, so the left shows hoppers 1 to
        ' 3 from indices 0 to 2, and the right shows 4 and 5 from indices 3 and 4.
        For counter = 0 To m_intTotalLineHopperValve - half - 1
            dg_table(6 + counter, 2) = Language("PP_LineHopper") & " " & (half + 1 + counter)
            dg_table(6 + counter, 3) = WeightToViewHotKey(m_structHK.LineHoppersWeights(half + counter))
        Next


    End Sub

End Class
