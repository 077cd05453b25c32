' Keeps a schedule of ARRAY_SIZE (20) mixing and filling rows that is exchanged with the
' controller under command 295 and edited in a data grid. InitializeTable reads the auger and
' line-hopper valve counts and creates the shared lists. SetRowsAndColsNum sizes the grid from
' those counts, and CopyDataVer1 reads or writes m_ListMixingFilling through conv_buf.
' ConvertDataFromStructureToDataTableVer1 fills the grid table, PrepareGridForDisplay sets
' headers, formats and locked cells, and UpdateStructVer1 writes edited cells back into the
' records. Every method indexes rows 0 to 19 of m_ListMixingFilling, so the list must first be
' filled by a read in the ControllerFromPlatinumPro direction. All the methods share one column
' layout: row number, time, feed type, four or eight auger percent columns, the inter-hopper
' column, then one column per connected valve.
Option Strict Off
Option Explicit On

Imports DalnoMex
Imports System.Linq

Public Class FeedMixingFilling
    Inherits cPlatinumProTable


#Region "Const"
    ''' <summary>
    ''' Declared As Object under Option Strict Off, so its members are reached late-bound.
    ''' CopyDataVer1 and UpdateStructVer1 both use it as the working record for the current row.
    ''' </summary>
    Dim MixingFilling As Object = New FeedMixingFilling_Struct
    ''' <summary>
    ''' After a read from the controller this list holds one record per schedule row, and index i is
    ''' grid row i.
    ''' </summary>
    Private m_ListMixingFilling As List(Of FeedMixingFilling_Struct)

    ''' <summary>
    ''' Sets both the number of grid rows and the number of records in each controller transfer.
    ''' </summary>
    Const ARRAY_SIZE As Short = 20
    Const PERCENT As Short = 100

    ''' <summary>
    ''' Number of connected line-hopper valves. It sets how many valve fields each record carries in
    ''' the buffer and how many valve columns the grid shows.
    ''' </summary>
    Dim m_intTotalLineHopperValve As Byte
    Dim m_intTotalAuger As Byte
    ''' <summary>
    ''' Only UpdateStructVer1 reads this, to decide the HopperAuger value.
    ''' </summary>
    Dim m_intTotalAugerHopper As Byte ' from the inter hopper
    ''' <summary>
    ''' True when a connected auger has a device number above 4. This switches the grid between four
    ''' and eight auger columns.
    ''' </summary>
    Dim MoreThenFourAugers As Boolean
    ''' <summary>
    ''' PrepareGridForDisplay sets this to 7 in four-auger mode and 11 in eight-auger mode. The
    ''' other grid methods hard-code the same values as k.
    ''' </summary>
    Dim AUGER_HOPPER_COL As Byte = 0
    ''' <summary>
    ''' First auger percent column. Auger n is in column 3 + n.
    ''' </summary>
    Dim AUGER_START_COL As Byte = 3
    Dim AUGER_END_COL As Byte = 0


    Const TYPE_NONE As Integer = 0
    ''' <summary>
    ''' Valve numbers above this are labelled "M" with the number minus 16, so valve 18 is shown as
    ''' "M 2". Valve numbers of 16 or less are labelled "F" with the number unchanged.
    ''' </summary>
    Const START_MALE As Integer = 16

#End Region

    ''' <summary>
    ''' Largest number of valves the group can hold. It sizes m_listConnectedValve, while
    ''' m_intTotalLineHopperValve counts only the valves that are connected.
    ''' </summary>
    Dim TOTAL_VALVE As Short
    Private m_ListAugerValue As List(Of Short)

#Region "initialize table"
    Public Sub New()
        MyBase.New()
        ' Command ID that the base class uses for this table. The row and column counts are read
        ' from the controller, not fixed here.
        m_intTableCommandID = 295
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Dim m_dsply As datagridDisplay

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The device counts read here decide the buffer layout and the grid width, so this method
        ' must run before CopyData and SetRowsAndColsNum.
        TOTAL_VALVE = m_objDevicesGroupsManager.MaxDevicesInGroup("LineHopperValve", TypeOfIO.Analog)
        m_intTotalLineHopperValve = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("LineHopperValve", TypeOfIO.Analog)
        m_intTotalAuger = m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Analog)
        m_intTotalAugerHopper = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("InterHopperAuger", TypeOfIO.Analog)

        ' The list is cleared and then appended in order, so m_listConnectedAuger(i) is the entry
        ' just added. The first connected auger numbered above 4 sets the flag and ends the loop.
        ' A connected auger numbered 4 or less clears the flag only if it comes before that. If no
        ' auger is connected, the flag keeps its earlier value.
        m_listConnectedAuger.Clear()
        For i As Short = 0 To m_intTotalAuger - 1
            m_listConnectedAuger.Add(m_objDevicesGroupsManager.ConnectedDeviceNumber("Auger", i))
            If (m_objDevicesGroupsManager.IsDeviceConnected("Auger", m_listConnectedAuger(i), TypeOfIO.Analog)) Then
                If ((m_listConnectedAuger(i) > 4)) Then
                    MoreThenFourAugers = True
                    Exit For
                Else
                    MoreThenFourAugers = False
                End If
            End If
        Next i
        m_ListAugerCoulmns = New Dictionary(Of Short, Short)
        ' Holds a device number for every valve position. PrepareGridForDisplay reads the first
        ' m_intTotalLineHopperValve entries to build the valve headers.
        m_listConnectedValve.Clear()
        For i As Short = 0 To TOTAL_VALVE - 1
            m_listConnectedValve.Add(m_objDevicesGroupsManager.ConnectedDeviceNumber("LineHopperValve", i))
        Next

        ' Creates new, empty lists. Reading from the controller appends rows, so a read that
        ' follows this starts at index 0.
        m_ListMixingFilling = New List(Of FeedMixingFilling_Struct)
        m_ListAugerValue = New List(Of Short)
    End Sub

#End Region

    Public Overrides Sub CopyData(data_direction As DataDirection)
        CopyDataVer1(data_direction)
    End Sub
    ''' <summary>
    ''' Both directions move the same fields in the same order for each of the 20 rows. Each row is
    ''' Time_time, then Time_Type, then Auger_Num, Auger_Type and Auger_Precent for each auger, then
    ''' HopperAuger, then quantity, id, view number and type for each connected valve. A change to
    ''' that order in one branch must be copied to the other branch, or the buffer will no longer
    ''' match.
    ''' </summary>
    Public Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim j As Integer
        Dim AugerSize As Integer = 1
        Dim Float_Data As Single
        Dim Bird_Data As _BIRD_TYPE
        Dim ID As Integer
        Dim Num As Short

        For j = 0 To ARRAY_SIZE - 1
            ' A read builds a new record for each row. A write sends the record already stored at
            ' row j.
            If data_direction = DataDirection.ControllerFromPlatinumPro Then MixingFilling = New FeedMixingFilling_Struct Else MixingFilling = m_ListMixingFilling(j)

            Utilities.ElementConverterA(conv_buf, MixingFilling.Time_time, data_direction, AugerSize)
            Utilities.ElementConverterA(conv_buf, MixingFilling.Time_Type, data_direction, AugerSize)

            If data_direction = DataDirection.ControllerFromPlatinumPro Then
                ' The auger arrays have 8 slots (indices 0 to 7), so m_intTotalAuger must not
                ' exceed 8.
                For i = 0 To m_intTotalAuger - 1
                    Utilities.ElementConverterA(conv_buf, MixingFilling.Auger_Num(i), data_direction, AugerSize)
                    Utilities.ElementConverterA(conv_buf, MixingFilling.Auger_Type(i), data_direction, AugerSize)
                    Utilities.ElementConverterA(conv_buf, MixingFilling.Auger_Precent(i), data_direction, AugerSize)
                Next

                Utilities.ElementConverterA(conv_buf, MixingFilling.HopperAuger, data_direction, AugerSize)
                If m_intTotalLineHopperValve > 0 Then
                    For ii As Integer = 0 To m_intTotalLineHopperValve - 1
                        ' Each valve field is converted into a shared local and then appended.
                        ' After the loop, each hopper list has one entry per connected valve, in
                        ' valve order.
                        Utilities.ElementConverterA(conv_buf, Float_Data, data_direction, AugerSize)
                        MixingFilling.List_HopperQty.Add(Float_Data)

                        Utilities.ElementConverterA(conv_buf, ID, data_direction, AugerSize)
                        MixingFilling.List_HopperId.Add(ID)

                        Utilities.ElementConverterA(conv_buf, Num, data_direction, AugerSize)
                        MixingFilling.List_HopperNumView.Add(Num)

                        Utilities.ElementConverterA(conv_buf, Bird_Data, data_direction, AugerSize)
                        MixingFilling.List_HopperType.Add(Bird_Data)

                    Next
                End If
                ' Rows are appended, which relies on InitializeTable having left the list empty.
                m_ListMixingFilling.Add(MixingFilling)
            Else
                For i = 0 To m_intTotalAuger - 1
                    Utilities.ElementConverterA(conv_buf, MixingFilling.Auger_Num(i), data_direction, AugerSize)
                    Utilities.ElementConverterA(conv_buf, MixingFilling.Auger_Type(i), data_direction, AugerSize)
                    Utilities.ElementConverterA(conv_buf, MixingFilling.Auger_Precent(i), data_direction, AugerSize)
                Next

                Utilities.ElementConverterA(conv_buf, MixingFilling.HopperAuger, data_direction, AugerSize)
                If (m_intTotalLineHopperValve > 0) Then
                    For ii As Integer = 0 To m_intTotalLineHopperValve - 1
                        ' The write side indexes the hopper lists by position. It needs the
                        ' entries that the read side created, one per connected valve.
                        Utilities.ElementConverterA(conv_buf, MixingFilling.List_HopperQty(ii), data_direction, AugerSize)
                        Utilities.ElementConverterA(conv_buf, MixingFilling.List_HopperId(ii), data_direction, AugerSize)
                        Utilities.ElementConverterA(conv_buf, MixingFilling.List_HopperNumView(ii), data_direction, AugerSize)
                        Utilities.ElementConverterA(conv_buf, MixingFilling.List_HopperType(ii), data_direction, AugerSize)
                    Next
                End If
            End If
        Next
    End Sub
#Region "Data Grid"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim k As Byte = 0
        Dim j As Integer
        Dim i As Integer
        Dim ValueDone1 As Boolean = False
        Dim ValueDone2 As Boolean = False

        ' Keeps a reference to the display for later use by this object.
        m_dsply = dg_display
        For j = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(j) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_AdvanceFeeding0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_AdvanceFeeding1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_AdvanceFeeding2")

        ' The header of auger column 3 + n uses Auger_Type(n) taken from row n, not from one fixed
        ' row.
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_AdvanceFeeding3") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(0).Auger_Type(0))

        dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_AdvanceFeeding4") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(1).Auger_Type(1))
        dg_display.TheDataGrid.Columns(5).HeaderText = Language("PP_AdvanceFeeding5") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(2).Auger_Type(2))
        dg_display.TheDataGrid.Columns(6).HeaderText = Language("PP_AdvanceFeeding6") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(3).Auger_Type(3))

        ValueDone1 = False
        ValueDone2 = False
        ' Auger type 0 locks the whole column. A Serial auger locks the first CurrentIn row and
        ' the first Weight row and leaves later ones editable. A CurrentIn or Weight auger is
        ' editable only on rows of the same type, and the first such row is locked. ValueDone1 and
        ' ValueDone2 are reset for each column and track CurrentIn and Weight rows respectively.
        For j = 0 To 3
            ValueDone1 = False
            ValueDone2 = False
            ' Whether the whole column is locked is decided by row j's type for auger j.
            If (m_ListMixingFilling(j).Auger_Type(j) = 0) Then
                dg_display.TheDataGrid.Columns(AUGER_START_COL + j).ReadOnly = True
            Else

                For i = 0 To m_intTableTotalRows - 1
                    Select Case m_ListMixingFilling(i).Auger_Type(j)
                        Case MIXING_FEED_TYPE.Serial
                            Select Case m_ListMixingFilling(i).Time_Type
                                Case MIXING_FEED_TYPE.CurrentIn
                                    If ValueDone1 = False Then
                                        dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                                        ValueDone1 = True
                                    Else
                                        dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = False
                                    End If
                                Case MIXING_FEED_TYPE.Weight
                                    If ValueDone2 = False Then
                                        dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                                        ValueDone2 = True
                                    Else
                                        dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = False

                                    End If
                            End Select
                        Case MIXING_FEED_TYPE.CurrentIn
                            If m_ListMixingFilling(i).Auger_Type(j) = m_ListMixingFilling(i).Time_Type Then
                                If ValueDone1 = False Then
                                    dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                                    ValueDone1 = True
                                Else
                                    dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = False

                                End If
                            Else
                                dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                            End If
                        Case MIXING_FEED_TYPE.Weight
                            If m_ListMixingFilling(i).Auger_Type(j) = m_ListMixingFilling(i).Time_Type Then
                                If ValueDone2 = False Then
                                    dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                                    ValueDone2 = True
                                Else

                                    dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = False
                                End If
                            Else
                                dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                            End If
                        Case MIXING_FEED_TYPE.None

                            dg_display.TheDataGrid.Rows(i).Cells(AUGER_START_COL + j).ReadOnly = True
                    End Select
                Next
            End If
        Next


        ' This is applied after the per-cell loop, so column 3 ends up read-only whatever the loop
        ' set for its cells.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(3).ReadOnly = True

        dg_display.ColumnFormat(0) = "{0:0}"
        ' Time values appear in column 1 in the "00:00" format. Row numbers in column 0 appear as
        ' plain integers.
        dg_display.ColumnFormat(1) = "{0:00:00}"
        ' Column 2 becomes a combo column. The labels come from the same Mixing_Feed_Type keys
        ' that ConvertDataFromStructureToDataTableVer1 uses to show Time_Type.
        dg_display.ColumnPresentation(2) = New Windows.Forms.DataGridViewComboBoxCell
        For i = 0 To m_intTableTotalRows - 1
            dg_display.ComboCellList(i, 2) = Language("Mixing_Feed_Type0")
            dg_display.ComboCellList(i, 2) = Language("Mixing_Feed_Type1")
            dg_display.ComboCellList(i, 2) = Language("Mixing_Feed_Type2")
            dg_display.ComboCellList(i, 2) = Language("Mixing_Feed_Type3")
        Next

        dg_display.ColumnFormat(3) = "{0:0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"
        If MoreThenFourAugers = True Then
            ' In eight-auger mode, the header of column 7 + n uses row 4 + n's Auger_Type(4 + n),
            ' following the same pattern as columns 3 to 6.
            dg_display.TheDataGrid.Columns(7).HeaderText = Language("PP_AdvanceFeeding7") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(4).Auger_Type(4))
            dg_display.TheDataGrid.Columns(8).HeaderText = Language("PP_AdvanceFeeding8") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(5).Auger_Type(5))
            dg_display.TheDataGrid.Columns(9).HeaderText = Language("PP_AdvanceFeeding9") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(6).Auger_Type(6))
            dg_display.TheDataGrid.Columns(10).HeaderText = Language("PP_AdvanceFeeding10") & "  " & Language("Mixing_Auger_Type" & m_ListMixingFilling(7).Auger_Type(7))

            dg_display.ColumnFormat(7) = "{0:0}"
            dg_display.ColumnFormat(8) = "{0:0}"
            dg_display.ColumnFormat(9) = "{0:0}"
            dg_display.ColumnFormat(10) = "{0:0}"

            ValueDone1 = False
            ValueDone2 = False
            For j = 0 To 3
                ' The column lock checks row 4+j, and the per-cell rules cover every row. With
                ' m_intTotalAuger of 8, the target columns are 7 to 10.
                If (m_ListMixingFilling(AUGER_START_COL + 1 + j).Auger_Type(AUGER_START_COL + 1 + j) = 0) Then
                    dg_display.TheDataGrid.Columns(m_intTotalAuger - 1 + j).ReadOnly = True
                Else
                    ValueDone1 = False
                    ValueDone2 = False
                    For i = 0 To m_intTableTotalRows - 1
                        ' Auger index AUGER_START_COL + 1 + j covers augers 4 to 7. The same lock
                        ' rules are used as for the first four columns.
                        Select Case m_ListMixingFilling(i).Auger_Type(AUGER_START_COL + 1 + j)
                            Case MIXING_FEED_TYPE.Serial
                                Select Case m_ListMixingFilling(i).Time_Type
                                    Case MIXING_FEED_TYPE.CurrentIn
                                        If ValueDone1 = False Then
                                            dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                                            ValueDone1 = True
                                        Else
                                            dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = False
                                        End If
                                    Case MIXING_FEED_TYPE.Weight
                                        If ValueDone2 = False Then
                                            dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                                            ValueDone2 = True
                                        Else
                                            dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = False

                                        End If
                                End Select
                            Case MIXING_FEED_TYPE.CurrentIn
                                If m_ListMixingFilling(i).Auger_Type(AUGER_START_COL + 1 + j) = m_ListMixingFilling(i).Time_Type Then
                                    If ValueDone1 = False Then
                                        dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                                        ValueDone1 = True
                                    Else
                                        dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = False
                                    End If
                                Else
                                    dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                                End If
                            Case MIXING_FEED_TYPE.Weight
                                If (m_ListMixingFilling(i).Auger_Type(AUGER_START_COL + 1 + j) = m_ListMixingFilling(i).Time_Type) Then
                                    If ValueDone2 = False Then
                                        dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                                        ValueDone2 = True
                                    Else
                                        dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = False
                                    End If
                                Else
                                    dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                                End If
                            Case MIXING_FEED_TYPE.None
                                dg_display.TheDataGrid.Rows(i).Cells(m_intTotalAuger - 1 + j).ReadOnly = True
                        End Select
                    Next
                End If
            Next
            ' These positions must match the k values (11 or 7) that
            ' ConvertDataFromStructureToDataTableVer1 and UpdateStructVer1 use for the
            ' inter-hopper column.
            AUGER_HOPPER_COL = 11
            AUGER_END_COL = 10
        Else
            AUGER_HOPPER_COL = 7

            AUGER_END_COL = 6
        End If

        ' The inter-hopper column is always read-only. UpdateStructVer1 derives its value from the
        ' device count, not from what the cell shows.
        dg_display.TheDataGrid.Columns(AUGER_HOPPER_COL).ReadOnly = True
        dg_display.TheDataGrid.Columns(AUGER_HOPPER_COL).HeaderText = Language("PP_AdvanceFeedingInter")
        k = AUGER_HOPPER_COL
        Dim STR As String = ""

        If m_intTotalLineHopperValve > 0 Then
            ' Valve columns start one column after the inter-hopper column, and k moves on one
            ' column per valve. With 3 valves in four-auger mode they are columns 8, 9 and 10.
            k = k + 1
            For j = 0 To m_intTotalLineHopperValve - 1
                dg_display.ColumnFormat(k) = "{0:0}"
                If (m_listConnectedValve(j) > START_MALE) Then
                    STR = "M"
                    dg_display.TheDataGrid.Columns(k).HeaderText = Language("PP_AdvanceFeeding") & " " & STR & " " & (m_listConnectedValve(j) - START_MALE)
                Else
                    STR = "F"
                    dg_display.TheDataGrid.Columns(k).HeaderText = Language("PP_AdvanceFeeding") & " " & STR & " " & m_listConnectedValve(j)
                End If
                k = k + 1
            Next
            For j = 0 To m_intTotalLineHopperValve - 1
                For i = 0 To m_intTableTotalRows - 1
                    ' A valve cell is editable only for a CurrentIn row whose hopper type is 0, or
                    ' a Weight row whose hopper type is 1. A None row is locked. Serial has an
                    ' empty case and VB does not fall through, so Serial cells keep their default
                    ' state.
                    Select Case m_ListMixingFilling(i).Time_Type
                        Case MIXING_FEED_TYPE.None
                            dg_display.TheDataGrid.Rows(i).Cells(AUGER_HOPPER_COL + 1 + j).ReadOnly = True
                        Case MIXING_FEED_TYPE.CurrentIn
                            If m_ListMixingFilling(i).List_HopperType(j) = 0 Then
                                dg_display.TheDataGrid.Rows(i).Cells(AUGER_HOPPER_COL + 1 + j).ReadOnly = False
                            Else
                                dg_display.TheDataGrid.Rows(i).Cells(AUGER_HOPPER_COL + 1 + j).ReadOnly = True
                            End If
                        Case MIXING_FEED_TYPE.Serial
                        Case MIXING_FEED_TYPE.Weight
                            If m_ListMixingFilling(i).List_HopperType(j) = 1 Then
                                dg_display.TheDataGrid.Rows(i).Cells(AUGER_HOPPER_COL + 1 + j).ReadOnly = False
                            Else
                                dg_display.TheDataGrid.Rows(i).Cells(AUGER_HOPPER_COL + 1 + j).ReadOnly = True
                            End If
                    End Select
                Next
            Next

        End If
        Return True
    End Function

    ''' <summary>
    ''' Eight-auger mode: 4 + m_intTotalAuger + valves. With 8 augers and 3 valves this gives 15
    ''' columns: 0 to 2 fixed, 3 to 10 augers, 11 inter-hopper, 12 to 14 valves. Four-auger mode: 8
    ''' + valves. With 3 valves this gives 11 columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = ARRAY_SIZE
        If MoreThenFourAugers = True Then
            m_intTableTotalColumns = 4 + m_intTotalAuger + m_intTotalLineHopperValve
        Else
            m_intTableTotalColumns = 8 + m_intTotalLineHopperValve
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ConvertDataFromStructureToDataTableVer1(dg_table)
    End Sub
    ''' <summary>
    ''' Writes every row in column order: row number i + 1, time as text, the feed type label, the
    ''' auger percents, the inter-hopper text, then the valve cells.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As datagridTable)
        Dim i As Integer = 0
        Dim j As Integer
        Dim k As Byte = 0
        Dim STR As String = ""

        While i <= ARRAY_SIZE - 1
            k = 0
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(Utilities.FromNumToTime(m_ListMixingFilling(i).Time_time), i, 1)
            dg_table.AddData(Language("Mixing_Feed_Type" & m_ListMixingFilling(i).Time_Type), i, 2)

            dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(0), i, 3)
            dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(1), i, 4)
            dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(2), i, 5)
            dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(3), i, 6)

            If MoreThenFourAugers = True Then
                dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(4), i, 7)
                dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(5), i, 8)
                dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(6), i, 9)
                dg_table.AddData(m_ListMixingFilling(i).Auger_Precent(7), i, 10)
                k = 11
            Else
                k = 7
            End If

            STR = ""
            ' HopperAuger 1 and 2 are shown as those numbers, and 3 is shown as "1 & 2". Zero and
            ' any other value are shown as "---".
            Select Case m_ListMixingFilling(i).HopperAuger
                Case 0
                    STR = "---"
                Case 1
                    STR = "1"
                Case 2
                    STR = "2"
                Case 3
                    STR = "1 & 2"
                Case Else
                    STR = "---"
            End Select


            dg_table.AddData(STR, i, k)
            If m_intTotalLineHopperValve > 0 Then
                k = k + 1
                For j = 0 To m_intTotalLineHopperValve - 1
                    ' A quantity is shown only in the cells that PrepareGridForDisplay can make
                    ' editable: CurrentIn with hopper type 0, or Weight with hopper type 1. All
                    ' other cells show "---", which UpdateStructVer1 reads back as 0.
                    Select Case m_ListMixingFilling(i).Time_Type
                        Case MIXING_FEED_TYPE.Serial
                            dg_table.AddData("---", i, k)
                        Case MIXING_FEED_TYPE.None
                            dg_table.AddData("---", i, k)
                        Case MIXING_FEED_TYPE.CurrentIn
                            If m_ListMixingFilling(i).List_HopperType(j) = 0 Then
                                dg_table.AddData(WeightToView(m_ListMixingFilling(i).List_HopperQty(j), False), i, k)
                            Else
                                dg_table.AddData("---", i, k)
                            End If
                        Case MIXING_FEED_TYPE.Weight
                            If m_ListMixingFilling(i).List_HopperType(j) = 1 Then
                                dg_table.AddData(WeightToView(m_ListMixingFilling(i).List_HopperQty(j), False), i, k)
                            Else
                                dg_table.AddData("---", i, k)
                            End If
                    End Select
                    k = k + 1

                Next
            End If
            i += 1
        End While

        ' Called only after every cell of all 20 rows has been written.
        UpdateHelpArray(dg_table)
    End Sub

    Dim ValidType As Short
    Dim DeviceNum As Short
    Dim DeviceId As Integer
    ''' <summary>
    ''' Created at declaration, so InitializeTable can call Clear on them without checking for
    ''' Nothing.
    ''' </summary>
    Dim m_listConnectedAuger As New List(Of Short)
    Dim m_listConnectedValve As New List(Of Short)
    Private m_ListAugerCoulmns As Dictionary(Of Short, Short)

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer1(dg_table, dg_display)
    End Sub
    ''' <summary>
    ''' Writes back the time, the auger percents and the valve quantities. HopperAuger is recomputed
    ''' from the device count. Time_Type, the auger types, and the valve ids, view numbers and types
    ''' keep their stored values.
    ''' </summary>
    Public Sub UpdateStructVer1(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        Dim j As Integer
        Dim k As Byte
        Dim hopper_qty As Single = 0
        Dim hopper_id As Short = 0


        For i = 0 To ARRAY_SIZE - 1
            ' The record is a class instance, so the edits go into the same object. Removing it at
            ' i and inserting it again at i leaves the order and count of the list unchanged.
            MixingFilling = m_ListMixingFilling(i)
            m_ListMixingFilling.RemoveAt(i)
            k = 0

            MixingFilling.Time_time = Utilities.FromTimeToNum(dg_table(i, 1))
            ' No connected inter-hopper augers give 0, one gives 1, two copy the row's Time_Type
            ' value, and more than two give 0.
            Select Case (m_intTotalAugerHopper)
                Case 0
                    MixingFilling.HopperAuger = 0
                Case 1
                    MixingFilling.HopperAuger = 1
                Case 2
                    MixingFilling.HopperAuger = MixingFilling.Time_Type
                Case Else
                    MixingFilling.HopperAuger = 0
            End Select

            For j = 0 To 3
                ' "---" is replaced by 0 in the table itself, before the cell is assigned to the
                ' Byte percent.
                If (dg_table(i, 3 + j) = "---") Then dg_table(i, 3 + j) = 0
                MixingFilling.Auger_Precent(j) = dg_table(i, 3 + j)
            Next

            If MoreThenFourAugers = True Then
                ' Augers 4 to 7 read from grid columns 7 to 10. k then points at the inter-hopper
                ' column, 11 here or 7 in four-auger mode.
                For j = 4 To 7
                    If dg_table(i, 3 + j) = "---" Then dg_table(i, 3 + j) = 0
                    MixingFilling.Auger_Precent(j) = dg_table(i, 3 + j)
                Next
                k = 11
            Else
                k = 7
            End If

            If m_intTotalLineHopperValve > 0 Then
                k = k + 1

                For j = 0 To m_intTotalLineHopperValve - 1
                    ' "---" and locked valve cells are stored as a quantity of 0. Other cells go
                    ' through WeightToTransmit before they are stored.
                    If (dg_table(i, k) = "---") Then
                        hopper_qty = 0
                    Else
                        hopper_qty = dg_table(i, k)
                    End If
                    MixingFilling.List_HopperQty(j) = WeightToTransmit(hopper_qty)
                    k = k + 1
                Next
            End If

            m_ListMixingFilling.Insert(i, MixingFilling)
        Next

    End Sub

#End Region

    ''' <summary>
    ''' One schedule row. Each auger array has 8 slots, and the hopper lists stay empty until a
    ''' controller read adds one entry per connected valve.
    ''' </summary>
    Public Class FeedMixingFilling_Struct
        Public Time_time As Short      'Time
        Public Time_Type As DalnoMex.MIXING_FEED_TYPE      'Type
        Public Auger_Num As Short()
        Public Auger_Type As DalnoMex.MIXING_FEED_TYPE()
        Public Auger_Precent As Byte()
        Public HopperAuger As Byte
        Public List_HopperQty As List(Of Single)
        Public List_HopperId As List(Of Integer)
        Public List_HopperNumView As List(Of Short)
        Public List_HopperType As List(Of Byte)
        Public Sub New()
            ReDim Auger_Num(7)
            ReDim Auger_Type(7)
            ReDim Auger_Precent(7)
            List_HopperQty = New List(Of Single)
            List_HopperId = New List(Of Integer)
            List_HopperNumView = New List(Of Short)
            List_HopperType = New List(Of Byte)
        End Sub
    End Class
End Class
