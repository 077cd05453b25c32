' Reads and writes a record of bird-scale and feed-silo readings and shows the three scales in a
' read-only upper grid and the two silos in a lower grid built from a DataTable.
' ConvertDataFromStructureToDataTable fills the upper grid and then rebuilds the lower table
' through UpdateDownGrid. UpdateDownGrid needs the headers added by InitializeTable and the column
' count set by SetRowsAndColsNum. The lower table reaches the host through
' m_objUpdateLowerGridMethod and is read back through DownGridProperties. The CellValueChanged
' handler keeps a copy of the edited table.
Imports Ralsator.modConsts
Imports DalnoMex.Utilities
Imports System.Windows.Forms.DataGridViewContentAlignment


Public Class HK_Scales
    Inherits SolnoLio.cPlatinumTable
    Const TOTAL_SCALES As Byte = 3
    Const TOTAL_SILOS As Byte = 2

    Private m_structHK As HK_Scales_Struct
    ''' <summary>
    ''' A single properties object is reused for every refresh; DownGridProperties and
    ''' UpdateDownGrid both overwrite its fields.
    ''' </summary>
    Private m_objDownGridProperties As New DalnoMex.GridProperties
    Private m_ListStrFeedGridColumnsHeader As New List(Of String)
    Public Sub New()
        m_intTableCommandID = 95
        ' The arguments are upper bounds: 2 gives BirdRef two slots and the other scale arrays
        ' three each, matching TOTAL_SCALES, and 1 gives each silo array two slots, matching
        ' TOTAL_SILOS.
        m_structHK = New HK_Scales_Struct(TOTAL_SILOS, 1)
        struct_size = sizeof(m_structHK)
        m_intRecordSize = struct_size
        m_boolShowDownGrid = True
        _ShowColumnsHeader = True
        ' The table starts empty, so the first ConvertDataFromStructureToDataTable call builds it
        ' without pushing it to the host.
        m_objDtForDownGrid = New DataTable
    End Sub

    Public Overrides ReadOnly Property DownGridProperties() As DalnoMex.GridProperties
        Get
            ' Counts and data are read from the current table on every access, so they follow a
            ' table rebuilt by UpdateDownGrid or copied in by ValidateDownGrid.
            m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            m_objDownGridProperties.Data = m_objDtForDownGrid
            m_objDownGridProperties.IsReadOnly = False
            m_objDownGridProperties.ShowColumnsHeaders = True
            Return m_objDownGridProperties
        End Get
    End Property
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Dim _Event As New DalnoMex.TableGridEventsHandlerDefinition
        _Event.GridEvent = DalnoMex.DataGridViewEvents.CellValueChanged
        ' The handler receives an Object and passes it on where a GridProperties is expected. No
        ' action is requested from the upper level.
        _Event.EventHandler = Sub(Row As Object) ValidateDownGrid(Row)
        _Event.PerformActionInUpperLevel = False
        _Event.ActionToPerform = DalnoMex.ActionToPerformInUpperLevel.NoAction
        TableGridEventListObject.Add(_Event)
    End Sub

    Private Sub ValidateDownGrid(ByVal DownGridData As DalnoMex.GridProperties)
        m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow
        If Not DownGridData.Data Is Nothing Then
            ' Storing a copy keeps later changes to the grid's own table out of the stored one;
            ' with no data, the previous table stays.
            m_objDtForDownGrid = DownGridData.Data.Copy
        End If
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The order must stay bin number, status, weight, A2D, zero, because UpdateDownGrid fills
        ' columns 0 to 4 by that index.
        m_ListStrFeedGridColumnsHeader.AddRange({CStr(Language("PP_FeedBin")), CStr(Language("PP_Status")), CStr(Language("PP_Weight")), CStr(Language("HK_ScalesAndFeedA2D")), CStr(Language("HK_ScalesAndFeedZero"))})
    End Sub

    Private Structure HK_Scales_Struct
        Dim AllowFeed As Byte

        Dim BirdRef() As UShort
        Dim BirdAvg() As UShort
        Dim LastWeight() As UShort
        Dim WeighCount() As UShort

        Dim SiloStatus() As Byte
        Dim SiloWeight() As System.Int32
        Dim SiloA2D() As UShort
        Dim SiloZero() As UShort

        Dim CurrentWeight() As Integer
        Dim SiloStep() As UShort

        Sub New(ByVal Scales As Integer, Feeders As Integer)
            ReDim BirdRef(Scales - 1)
            ReDim BirdAvg(Scales)
            ReDim LastWeight(Scales)
            ReDim WeighCount(Scales)
            ReDim SiloStatus(Feeders)
            ReDim SiloWeight(Feeders)
            ReDim SiloA2D(Feeders)
            ReDim SiloZero(Feeders)
            ReDim CurrentWeight(Feeders)
            ReDim SiloStep(Feeders)
        End Sub
    End Structure

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim offset_1 As Integer = 1
        With m_structHK
            Dim index As Integer
            Dim spare As Byte
            ElementConverterA(conv_buf, .AllowFeed, data_direction, offset_1)
            ' The byte after AllowFeed is read into a local and dropped, or written from a fresh
            ' zero, so the fields that follow keep their place in the buffer.
            ElementConverterA(conv_buf, spare, data_direction, offset_1)
            ' BirdRef has only TOTAL_SCALES - 1 entries, so this loop stops one short; the other
            ' scale loops cover all three.
            For index = 0 To TOTAL_SCALES - 2
                ElementConverterA(conv_buf, .BirdRef(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SCALES - 1
                ElementConverterA(conv_buf, .BirdAvg(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SCALES - 1
                ElementConverterA(conv_buf, .LastWeight(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SCALES - 1
                ElementConverterA(conv_buf, .WeighCount(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SILOS - 1
                ElementConverterA(conv_buf, .SiloStatus(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SILOS - 1
                ElementConverterA(conv_buf, .SiloWeight(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SILOS - 1
                ElementConverterA(conv_buf, .SiloA2D(index), data_direction, offset_1)
            Next
            For index = 0 To TOTAL_SILOS - 1
                ElementConverterA(conv_buf, .SiloZero(index), data_direction, offset_1)
            Next
        End With
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = MiddleCenter
        dg_display.ColumnAlignment(1) = MiddleCenter
        dg_display.ColumnAlignment(2) = MiddleCenter
        dg_display.ColumnAlignment(3) = MiddleCenter
        dg_display.ColumnAlignment(4) = MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        If m_enumScaleMode = BirdScaleAndFeed Then
            dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Scales"))
        End If
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("HK_ScalesAndFeedAvg"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("HK_ScalesAndFeedRef"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language("HK_ScalesAndFeedLast"))
        dg_display.TheDataGrid.Columns(4).HeaderText = CStr(Language("HK_ScalesAndFeedNo"))
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intTableTotalRows = TOTAL_SCALES
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = "1"
        dg_table(1, 0) = "2"
        ' Rows 0 and 1 are numbered by default and relabelled female and male in BirdScaleAndFeed
        ' mode; row 2 is the average row.
        If m_enumScaleMode = BirdScaleAndFeed Then
            dg_table(0, 0) = Language("PP_BIRD_INVENTORY_female")
            dg_table(1, 0) = Language("PP_BIRD_INVENTORY_male")
        End If
        dg_table(2, 0) = Language("HK_ScalesAndFeedAvg")
        For ScaleCnt As Integer = 0 To TOTAL_SCALES - 1
            ' Weights are kept in thousandths before WeightToView, so a raw 2350 is passed as
            ' 2.35.
            dg_table(ScaleCnt, 1) = WeightToView(m_structHK.BirdAvg(ScaleCnt) / 1000, False)
            ' Only rows 0 and 1 have a reference weight; index 2 would be past the end of BirdRef.
            If ScaleCnt < 2 Then
                dg_table(ScaleCnt, 2) = WeightToView(m_structHK.BirdRef(ScaleCnt) / 1000, False)
            End If
            dg_table(ScaleCnt, 3) = WeightToView(m_structHK.LastWeight(ScaleCnt) / 1000, False)
            dg_table(ScaleCnt, 4) = m_structHK.WeighCount(ScaleCnt)
        Next
        ' The host is updated only when the table already holds rows, which is false on the first
        ' call after construction.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)
    End Sub

    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        ' Reset removes both rows and columns, so columns are added again on every call and the
        ' cell definitions start from a new list.
        m_objDtForDownGrid.Reset()
        m_objDownGridProperties.GridCellsDefinition = New List(Of DalnoMex.GridCellDefinition)
        m_objDtForDownGrid.TableName = CStr(Language("PP_FeedBin"))
        Dim ColumnCount As Integer
        ' Needs m_intTableTotalColumns to be 5 and the five headers from InitializeTable. A larger
        ' count raises an out-of-range error here, outside the Try block.
        For ColumnCount = 0 To m_intTableTotalColumns - 1
            m_objDtForDownGrid.Columns.Add(m_ListStrFeedGridColumnsHeader(ColumnCount))
        Next
        For RowCount As Integer = 0 To m_structHK.SiloWeight.Length - 1
            Dim dr = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(dr)
            m_objDtForDownGrid.Rows(RowCount).Item(0) = RowCount + 1
            ' The status byte is cast to SiloStatus, and the member name becomes the language key;
            ' a byte that matches no member yields its number as the key.
            m_objDtForDownGrid.Rows(RowCount).Item(1) = Language(CType(m_structHK.SiloStatus(RowCount), SiloStatus).ToString)
            m_objDtForDownGrid.Rows(RowCount).Item(2) = String.Format("{0:0}", WeightToViewNoFormat(m_structHK.SiloWeight(RowCount)))
            m_objDtForDownGrid.Rows(RowCount).Item(3) = m_structHK.SiloA2D(RowCount)
            m_objDtForDownGrid.Rows(RowCount).Item(4) = m_structHK.SiloZero(RowCount)
            ' Each cell gets a read-only text-box definition, so the two silos add ten entries in
            ' all.
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, RowCount, 0)
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, RowCount, 1)
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, RowCount, 2)
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, RowCount, 3)
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, RowCount, 4)
        Next
        Try
            m_objDownGridProperties.ShowColumnsHeaders = True
            m_objDownGridProperties.Data = m_objDtForDownGrid
            If UpdateGrid Then
                ' Errors from setting the data or from the host callback are written to the error
                ' file with the controller ID instead of being thrown.
                m_objUpdateLowerGridMethod(m_objDownGridProperties)
            End If
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The list is only appended to and never replaced, so the caller's list receives each new
    ''' definition.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of DalnoMex.GridCellDefinition), ByVal CellRow As Integer, ByVal cellColumn As Integer, Optional ByVal CellType As DalnoMex.GridCellType = DalnoMex.GridCellType.TextBox, Optional ByVal IsReadOnly As Boolean = True)
        Dim _gridCellDef As New DalnoMex.GridCellDefinition
        _gridCellDef.CellColumn = cellColumn
        _gridCellDef.CellRow = CellRow
        _gridCellDef.CellType = CellType
        _gridCellDef.IsReadOnly = IsReadOnly
        Cells.Add(_gridCellDef)
    End Sub

End Class
