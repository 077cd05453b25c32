' Holds the per-silo status, step, A2D, zero and weight values exchanged with the controller under
' table command 161, and shows them in a read-only grid with one row per silo. InitializeTable
' sizes the silo arrays and the record size from the silo count, so it must run before CopyData or
' ConvertDataFromStructureToDataTable touch the arrays. CopyData moves data between conv_buf and
' the structure, and ConvertDataFromStructureToDataTable turns the structure into five display
' columns whose headers PrepareGridForDisplay applies.
Imports Ralsator.modConsts
Imports DalnoMex
Imports SolnoLio

Public Class HK_FeedBin
    Inherits cPlatinumTable

    Private Structure HK_SiloStruct
        Dim SiloStatus() As Byte
        Dim SiloStep() As UShort
        Dim SiloA2D() As UShort
        Dim SiloZero() As UShort
        Dim SiloWeight() As Integer
        Dim CurrentWeight() As Integer

        ''' <summary>
        ''' ReDim takes an upper bound, so each array gets TotalFeeders + 1 elements; passing silo
        ''' count minus one gives exactly one slot per silo, e.g. 4 silos -&gt; ReDim(3) -&gt;
        ''' indices 0 to 3.
        ''' </summary>
        Public Sub New(TotalFeeders As Integer)

            ReDim SiloStatus(TotalFeeders)
            ReDim SiloWeight(TotalFeeders)
            ReDim SiloA2D(TotalFeeders)
            ReDim SiloZero(TotalFeeders)
            ReDim CurrentWeight(TotalFeeders)
            ReDim SiloStep(TotalFeeders)
        End Sub
    End Structure
    Private m_structHK As HK_SiloStruct
    Private m_ListStrFeedGridColumnsHeader As New List(Of String)

    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 161

        m_boolShowDownGrid = True
        _ShowColumnsHeader = True
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_ListStrFeedGridColumnsHeader.AddRange({Language("PP_FeedBin"), Language("PP_Status"), Language("PP_Weight"),
                                                Language("HK_ScalesAndFeedA2D"), Language("HK_ScalesAndFeedZero")})

        ' The arrays exist only after this line, and the record size is taken from the structure
        ' built here, so a change in the silo count needs this to run again.
        m_structHK = New HK_SiloStruct(m_intNumberOfSilos - 1)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1

        ' The buffer holds whole arrays one after another (all statuses, then all steps, A2D,
        ' zero, weight), not one record per silo; index is shared across the loops, so reordering
        ' them would shift every later field.
        For j As Integer = 0 To m_intNumberOfSilos - 1
            ElementConverterA(conv_buf, m_structHK.SiloStatus(j), data_direction, index)
        Next

        For j As Integer = 0 To m_intNumberOfSilos - 1
            ElementConverterA(conv_buf, m_structHK.SiloStep(j), data_direction, index)
        Next

        For j As Integer = 0 To m_intNumberOfSilos - 1
            ElementConverterA(conv_buf, m_structHK.SiloA2D(j), data_direction, index)
        Next

        For j As Integer = 0 To m_intNumberOfSilos - 1
            ElementConverterA(conv_buf, m_structHK.SiloZero(j), data_direction, index)
        Next

        For j As Integer = 0 To m_intNumberOfSilos - 1
            ElementConverterA(conv_buf, m_structHK.SiloWeight(j), data_direction, index)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        ' Headers are looked up by column number, so the header list must hold at least
        ' m_intTableTotalColumns (5) entries, which InitializeTable supplies.
        For c_index As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(c_index) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(c_index).HeaderText = m_ListStrFeedGridColumnsHeader(c_index)
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intTableTotalRows = m_intNumberOfSilos
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For index As Integer = 0 To m_intNumberOfSilos - 1
            dg_table(index, 0) = index + 1
            ' The raw status byte is cast to the SiloStatus enum and the member's name becomes the
            ' language key.
            dg_table(index, 1) = Language(CType(m_structHK.SiloStatus(index), SiloStatus).ToString())
            ' The "0" format rounds to a whole number after WeightToViewNoFormat converts the
            ' weight, e.g. a converted 1234.6 shows as "1235".
            dg_table(index, 2) = String.Format("{0:0}", WeightToViewNoFormat(CSng(m_structHK.SiloWeight(index))))
            dg_table(index, 3) = m_structHK.SiloA2D(index)
            dg_table(index, 4) = m_structHK.SiloZero(index)
        Next

    End Sub

End Class
