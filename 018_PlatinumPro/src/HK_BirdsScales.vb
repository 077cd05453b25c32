' Holds a housekeeping record for bird scales and shows it in a five-column grid with a one-cell
' lower grid. The record has a feed flag plus per-scale reference, average, last-weight and
' weigh-count values, and it is moved to or from conv_buf. InitializeTable must run first, because
' it picks the scale count from the Platinum type and table version and sizes the structure and
' the record from that count. CopyData chooses the buffer layout by table version, and
' SetRowsAndColsNum sets the row count by scale mode. ConvertDataFromStructureToDataTable then
' fills that many rows and sends the feed flag to the lower grid through the base class's update
' delegate.
Imports DalnoMex
Public Class HK_BirdsScales
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Value-type record whose arrays stay Nothing until InitializeTable builds it, so any copy or
    ''' display call before that fails on the array access.
    ''' </summary>
    Private m_structHK As HK_Scales_Struct
    
    ''' <summary>
    ''' Structure for housekeepind display.
    ''' AllowFeed 0= no, 1=yes.
    ''' BirdRef[] scales for weghing new birds.
    ''' BirdAvg[] scales for display
    ''' LastWeight[].
    ''' WeighCount[].
    ''' </summary>
    ''' <remarks>array size = number of scalesfor display
    ''' BirdRef of array size -1
    ''' birdAvg of array size</remarks>
    Private Structure HK_Scales_Struct
        Dim AllowFeed As Byte
        Dim BirdRef As UInt16()
        Dim BirdAvg As UInt16()
        Dim LastWeight As UInt16()
        Dim WeighCount As UInt16()
        ''' <summary>
        ''' Scales is the scale count; for example, Scales = 4 gives BirdRef four slots (0 to 3) and
        ''' the other three arrays five slots (0 to 4). The extra slot is the average row that the
        ''' display loops read.
        ''' </summary>
        Sub New(ByVal Scales As Integer)
            ReDim BirdRef(Scales - 1)
            ReDim BirdAvg(Scales)
            ReDim LastWeight(Scales)
            ReDim WeighCount(Scales)
        End Sub
    End Structure
    ''' <summary>
    ''' Built fresh on each read of DownGridProperties; UpdateDownGrid works on whichever instance
    ''' that getter built last.
    ''' </summary>
    Private m_objDownGridProperties As GridProperties
    ''' <summary>
    ''' Scale count, either 2 or 4, chosen in InitializeTable; it sizes the arrays, bounds the copy
    ''' loops and sets the row count in separate scale mode.
    ''' </summary>
    Private m_intTotalBirdScales As Byte
    ''' <summary>
    ''' True for the Platinum types listed in InitializeTable, which always have two scales; the
    ''' display uses it to choose two numbered rows instead of four.
    ''' </summary>
    Private PlatinumTotalBirdScale As Boolean
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
        Get
            ' Row and column counts come from the lower-grid DataTable at the moment of the call,
            ' so a read before the table is filled reports its empty size.
            Me.m_objDownGridProperties = New GridProperties
            Me.m_objDownGridProperties.TotalColumns = Me.m_objDtForDownGrid.Columns.Count
            Me.m_objDownGridProperties.TotalRows = Me.m_objDtForDownGrid.Rows.Count
            Me.m_objDownGridProperties.ColumnsAlignment = New List(Of System.Windows.Forms.DataGridViewContentAlignment)
            ' Only one alignment is added, matching the single cell that
            ' ConvertDataFromStructureToDataTable writes at row 0, column 0.
            Me.m_objDownGridProperties.ColumnsAlignment.Add(Windows.Forms.DataGridViewContentAlignment.MiddleCenter)
            Me.m_objDownGridProperties.Data = Me.m_objDtForDownGrid
            Return Me.m_objDownGridProperties
        End Get
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        ' The base call must come first, because the Select below reads the Platinum type and
        ' table version it sets up.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        Select Case Me.m_enumPlatinumType
            Case 1101, 1102, 1103, 1107, 1108, 1109, 1117, 1118, 1120
                PlatinumTotalBirdScale = True
                Me.m_intTotalBirdScales = 2

            Case Else
                PlatinumTotalBirdScale = False
                ' Outside the listed types, table version 1 has two scales and every later version
                ' has four.
                Select Case Me.Table_Version
                    Case 1
                        Me.m_intTotalBirdScales = 2
                    Case Else
                        Me.m_intTotalBirdScales = 4
                End Select
        End Select

        ' The structure is rebuilt with the chosen count before its size is taken, so the record
        ' size follows the scale count.
        Me.m_structHK = New HK_Scales_Struct(Me.m_intTotalBirdScales)
        struct_size = Utilities.sizeof(Me.m_structHK)
        Me.m_intRecordSize = struct_size
        ' The total table data size is the record size plus one byte.
        Me.m_intTotalTableDataSize = m_intRecordSize + 1
    End Sub
    ''' <summary>
    ''' Dispatches on the same table version that InitializeTable used to size the arrays, so the
    ''' loop bounds in each copy routine match the array lengths.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer2(data_direction)
        End Select
    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim b As Integer
        Dim direction As Integer = 1
        Dim bitInteger As Byte
        ' Fields go through ElementConverterA in a fixed order: AllowFeed, one reserved byte, then
        ' BirdRef, BirdAvg, LastWeight and WeighCount. Changing the order changes which buffer
        ' value lands in which field.
        Utilities.ElementConverterA(conv_buf, Me.m_structHK.AllowFeed, data_direction, direction)

#Region "reserved"
        ' The reserved byte passes through a local variable, so its value is never kept in the
        ' structure.
        Utilities.ElementConverterA(conv_buf, bitInteger, data_direction, direction)
#End Region

        ' Version 1 always copies exactly two reference entries, which matches the two scales
        ' InitializeTable gives version 1 tables.
        For b = 0 To 1
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.BirdRef(b), data_direction, direction)
        Next
        ' The upper bound is inclusive, so each of these arrays copies scale count plus one
        ' entries, including the average slot.
        For b = 0 To Me.m_intTotalBirdScales
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.BirdAvg(b), data_direction, direction)
        Next

        For b = 0 To Me.m_intTotalBirdScales
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.LastWeight(b), data_direction, direction)
        Next

        For b = 0 To Me.m_intTotalBirdScales
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.WeighCount(b), data_direction, direction)
        Next

    End Sub
    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)

        Dim b As Integer
        Dim direction As Integer = 1
        Dim bitInteger As Byte
        Utilities.ElementConverterA(conv_buf, Me.m_structHK.AllowFeed, data_direction, direction)

#Region "reserved"
        Utilities.ElementConverterA(conv_buf, bitInteger, data_direction, direction)
#End Region
        ' Version 2 copies one reference entry per scale. For example, with four scales this
        ' routine moves the flag, the reserved byte and then 4 + 5 + 5 + 5 = 19 UInt16 values.
        For b = 0 To Me.m_intTotalBirdScales - 1
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.BirdRef(b), data_direction, direction)
        Next
        For b = 0 To Me.m_intTotalBirdScales
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.BirdAvg(b), data_direction, direction)
        Next

        For b = 0 To Me.m_intTotalBirdScales
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.LastWeight(b), data_direction, direction)
        Next

        For b = 0 To Me.m_intTotalBirdScales
            Utilities.ElementConverterA(conv_buf, Me.m_structHK.WeighCount(b), data_direction, direction)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(4) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        ' The first column's header is left blank in every mode except separate scales, where it
        ' names the scale column.
        If (Me.m_enumScaleMode = ScaleMode.SEPERATE) Then
            dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language.Item("PP_Scales")
        End If

        dg_display.TheDataGrid.Columns(1).HeaderText = Me.Language.Item("HK_ScalesAndFeedAvg")
        dg_display.TheDataGrid.Columns(2).HeaderText = Me.Language.Item("HK_ScalesAndFeedRef")
        dg_display.TheDataGrid.Columns(3).HeaderText = Me.Language.Item("HK_ScalesAndFeedLast")
        dg_display.TheDataGrid.Columns(4).HeaderText = Me.Language.Item("HK_ScalesAndFeedNo")
        ' Passes False, so the lower grid's data reference is refreshed but the update delegate is
        ' not invoked until data is converted.
        UpdateDownGrid(False)

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 5
        Select Case Me.m_enumScaleMode
            Case ScaleMode.SEPERATE
                ' One row per scale plus the average row; for example, four scales give five rows.
                ' A mode not listed here leaves the previous row count.
                Me.m_intTableTotalRows = Me.m_intTotalBirdScales + 1
            Case ScaleMode.TOTAL_FEMALE
                Me.m_intTableTotalRows = 3
            Case ScaleMode.TOTAL_MALE
                Me.m_intTableTotalRows = 2
            Case ScaleMode.TOTAL_MF
                Me.m_intTableTotalRows = 2
        End Select
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim b As Integer
        ' Each branch writes row labels into column 0, then loops over m_intTableTotalRows. Every
        ' stored value is divided by 1000 before WeightToView; for example, 2500 is passed as 2.5.
        ' WeighCount is shown raw.
        Select Case Table_Version
            Case 1
                dg_table(0, 0) = "1"
                dg_table(1, 0) = "2"
                If (m_enumScaleMode = ScaleMode.TOTAL_FEMALE) Then
                    dg_table(0, 0) = Language.Item("PP_BIRD_INVENTORY_female")
                    dg_table(1, 0) = Language.Item("PP_BIRD_INVENTORY_male")
                End If
                dg_table(2, 0) = Language.Item("HK_ScalesAndFeedAvg")
                For b = 0 To m_intTableTotalRows - 1
                    dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                    ' BirdRef has no slot for the final average row, so the reference column is
                    ' filled only for the scale rows.
                    If (b < 2) Then
                        dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                    End If
                    dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                    dg_table(b, 4) = m_structHK.WeighCount(b)
                Next
            Case Else
                ' Memory versions 1 through 22 branch on only two choices: female and male totals,
                ' or numbered scales. Every other scale mode falls into the numbered-scale layout.
                If (m_intMemoryVersion >= 1 And m_intMemoryVersion <= 22) Then
                    If (m_enumScaleMode = ScaleMode.TOTAL_FEMALE) Then
                        dg_table(0, 0) = Language.Item("PP_BIRD_INVENTORY_female")
                        dg_table(1, 0) = Language.Item("PP_BIRD_INVENTORY_male")
                        dg_table(2, 0) = Language.Item("HK_ScalesAndFeedAvg")
                        For b = 0 To m_intTableTotalRows - 1
                            dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                            If (b < 2) Then dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                            dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                            dg_table(b, 4) = m_structHK.WeighCount(b)
                        Next
                    Else
                        Select Case PlatinumTotalBirdScale
                            Case True
                                dg_table(0, 0) = "1"
                                dg_table(1, 0) = "2"
                                dg_table(2, 0) = Language.Item("HK_ScalesAndFeedAvg")
                                For b = 0 To m_intTableTotalRows - 1
                                    dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                    If (b < 2) Then dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                                    dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                    dg_table(b, 4) = m_structHK.WeighCount(b)
                                Next
                            Case Else
                                dg_table(0, 0) = "1"
                                dg_table(1, 0) = "2"
                                dg_table(2, 0) = "3"
                                dg_table(3, 0) = "4"
                                dg_table(4, 0) = Language.Item("HK_ScalesAndFeedAvg")
                                For b = 0 To m_intTableTotalRows - 1
                                    dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                    ' With four scales the average row is index 4, past the last
                                    ' BirdRef slot, so it gets no reference value.
                                    If (b < m_intTotalBirdScales) Then
                                        dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                                    End If

                                    dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                    dg_table(b, 4) = m_structHK.WeighCount(b)
                                Next
                        End Select
                    End If
                Else
                    Select Case m_enumScaleMode
                        Case ScaleMode.SEPERATE
                            Select Case PlatinumTotalBirdScale
                                Case True
                                    dg_table(0, 0) = "1"
                                    dg_table(1, 0) = "2"
                                    dg_table(2, 0) = Language.Item("HK_ScalesAndFeedAvg")
                                    For b = 0 To m_intTableTotalRows - 1
                                        dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                        If (b < 2) Then dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                                        dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                        dg_table(b, 4) = m_structHK.WeighCount(b)
                                    Next
                                Case Else
                                    dg_table(0, 0) = "1"
                                    dg_table(1, 0) = "2"
                                    dg_table(2, 0) = "3"
                                    dg_table(3, 0) = "4"
                                    dg_table(4, 0) = Language.Item("HK_ScalesAndFeedAvg")
                                    For b = 0 To m_intTableTotalRows - 1
                                        dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                        If (b < m_intTotalBirdScales) Then
                                            dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                                        End If
                                        dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                        dg_table(b, 4) = m_structHK.WeighCount(b)
                                    Next
                            End Select
                        Case ScaleMode.TOTAL_FEMALE
                            dg_table(0, 0) = Language.Item("PP_BIRD_INVENTORY_female")
                            dg_table(1, 0) = Language.Item("PP_BIRD_INVENTORY_male")
                            dg_table(2, 0) = Language.Item("HK_ScalesAndFeedAvg")
                            For b = 0 To m_intTableTotalRows - 1
                                dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                If (b < 2) Then dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                                dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                dg_table(b, 4) = m_structHK.WeighCount(b)
                            Next
                        ' One weighed row plus the average row. The row label uses the female
                        ' inventory text key, and the reference comes from BirdRef(0).
                        Case ScaleMode.TOTAL_MALE
                            dg_table(0, 0) = Language.Item("PP_BIRD_INVENTORY_female")
                            dg_table(1, 0) = Language.Item("HK_ScalesAndFeedAvg")
                            For b = 0 To m_intTableTotalRows - 1
                                dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                If (b < m_intTableTotalRows - 1) Then
                                    dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b) / 1000)
                                End If
                                dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                dg_table(b, 4) = m_structHK.WeighCount(b)
                            Next
                        Case ScaleMode.TOTAL_MF
                            dg_table(0, 0) = Language.Item("PP_BIRD_INVENTORY_male")
                            dg_table(1, 0) = Language.Item("HK_ScalesAndFeedAvg")
                            For b = 0 To m_intTableTotalRows - 1
                                dg_table(b, 1) = WeightToView(m_structHK.BirdAvg(b) / 1000)
                                If (b < m_intTableTotalRows - 1) Then
                                    ' This mode shows the second reference slot, BirdRef(1), on
                                    ' its single scale row, while the average, last-weight and
                                    ' count columns still read index b.
                                    dg_table(b, 2) = WeightToView(m_structHK.BirdRef(b + 1) / 1000)
                                End If
                                dg_table(b, 3) = WeightToView(m_structHK.LastWeight(b) / 1000)
                                dg_table(b, 4) = m_structHK.WeighCount(b)
                            Next


                    End Select
                End If
        End Select
        ' The text key is built by appending the numeric flag; for example, AllowFeed = 1 looks up
        ' "PP_Yes_No1" and shows it after the active label.
        Me.m_objDtForDownGrid.Rows(0)(0) = Me.Language("PP_Active") & " : " & Me.Language("PP_Yes_No" & m_structHK.AllowFeed)
        UpdateDownGrid(True)
    End Sub
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        ' Only acts once DownGridProperties has built an instance with data attached; it re-points
        ' that instance at the current lower-grid table.
        If Not IsNothing(m_objDownGridProperties.Data) Then
            m_objDownGridProperties.Data = Me.m_objDtForDownGrid
            If UpdateGrid Then
                ' Hands the refreshed properties to the delegate held by the base class, which
                ' redraws the lower grid.
                Me.m_objUpdateLowerGridMethod.Invoke(Me.m_objDownGridProperties)
            End If
        End If
    End Sub
End Class
