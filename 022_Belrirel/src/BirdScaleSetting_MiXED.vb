' Table 134 edits two byte ranges, one female and one male, together with a begin and end time
' held by a linked ScaleTimes object. CopyData moves the four range bytes between the structure
' and conv_buf. ConvertDataFromStructureToDataTable fills a 6-by-2 grid from the structure and
' ScaleTimes, and UpdateStruct writes the edited grid back. TransmitData sends this table, then
' copies and sends ScaleTimes. InitializeTable must run before the grid is filled or data is sent,
' because it creates ScaleTimes. Only Table_Version 6 is handled; for any other version these
' methods do nothing.
Imports DalnoMex

Partial Public Class BirdScaleSetting_MIXED
    Inherits SolnoLio.cPlatinumTable
    ''' <summary>
    ''' Holds the two range pairs; the constructor allocates their arrays so indices 0 and 1 exist
    ''' before CopyData or the grid touches them.
    ''' </summary>
    Dim scale_mixed As BirdScaleSetting_MIXED_Struct

    ''' <summary>
    ''' Each range is a pair of bytes at index 0 and 1; the grid lists female before male, while the
    ''' buffer stores male first.
    ''' </summary>
    Private Structure BirdScaleSetting_MIXED_Struct
        Dim Male_Range() As Byte
        Dim Female_Range() As Byte

        Sub Initialize()
            ReDim Male_Range(1)
            ReDim Female_Range(1)
        End Sub
    End Structure


    ''' <summary>
    ''' Initialize must run here because structure arrays stay Nothing until ReDim, and every
    ''' version 6 method indexes them directly.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 134
        _ShowColumnsHeader = False
        scale_mixed.Initialize()
        enable_send_to = True
    End Sub


    ''' <summary>
    ''' RelatedObjects is not forwarded to the base; the ScaleTimes reference is created only on the
    ''' first call and reused afterwards.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet)
        If (m_objScaleTimes Is Nothing) Then
            m_objScaleTimes = Me.CreateObjectReference("ScaleTimes", True, True)
        End If
    End Sub

    ''' <summary>
    ''' Source of the times shown in grid rows 0 and 1; stays Nothing until InitializeTable runs.
    ''' </summary>
    Dim m_objScaleTimes As ScaleTimes

    ''' <summary>
    ''' Sends this table through the base first and stops on failure; the ScaleTimes table then goes
    ''' out with the same Primery and offset, and its absence still yields True.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
        If Not MyBase.TransmitData(Primery, offset) Then Return False

        If Not m_objScaleTimes Is Nothing Then
            ' Loads the edited times into the ScaleTimes buffer so its TransmitData sends current
            ' values rather than stale ones.
            m_objScaleTimes.CopyData(DalnoMex.DataDirection.DATA_TO_CONTROLLER)
            If Not m_objScaleTimes.TransmitData(Primery, offset) Then
                Return False
            End If
        End If

        Return True
    End Function


    '-----------------------------------------------------------------------------
    ' Procedure  : CopyData
    ' DateTime   : 29/01/2015 07:13
    ' Purpose    : Coverts between data structure and local buffer
    '-----------------------------------------------------------------------------
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Any other Table_Version leaves both conv_buf and the structure untouched.
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure  : CopyDataVer6
    ' Purpose    : data compatible with version 6
    '-----------------------------------------------------------------------------
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim num_of_elements As Integer

        Try
            ' Each converter call handles a single Byte element.
            num_of_elements = 1


            ' The call order fixes the buffer layout as Male_Range(0), Male_Range(1),
            ' Female_Range(0), Female_Range(1); both directions use the same order, so reading and
            ' writing agree.
            Utilities.ElementConverter(conv_buf, scale_mixed.Male_Range(0), data_direction, num_of_elements, IsBigEndian)
            Utilities.ElementConverter(conv_buf, scale_mixed.Male_Range(1), data_direction, num_of_elements, IsBigEndian)
            Utilities.ElementConverter(conv_buf, scale_mixed.Female_Range(0), data_direction, num_of_elements, IsBigEndian)
            Utilities.ElementConverter(conv_buf, scale_mixed.Female_Range(1), data_direction, num_of_elements, IsBigEndian)

        Catch ex As Exception
            ' Errors are only shown in a message box; the caller is not told that conversion
            ' failed.
            MessageBox.Show(ex.Message, "BirdScaleSetting_MIXED::CopyDataVer5")
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    ' End function CopyData
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : PrepareGridForDisplay
    ' DateTime   : 29/01/2015 07:14
    ' Purpose    : Sets the look of the datagrid, column width, titles etc...
    '-----------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' For any other version the grid is left unformatted.
        If Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else

        End If

    End Function
    '-----------------------------------------------------------------------------


    '-----------------------------------------------------------------------------
    ' Procedure  : DisplayDataGridVer6
    '-----------------------------------------------------------------------------
    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try

            ' Column 0 holds the row labels and column 1 the values.
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

            ' Makes the labels uneditable, so only column 1 accepts input.
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' The pattern "00:00" lays a number out as four digits split by a colon, so a numeric
            ' 730 appears as 07:30.
            dg_display.RowFormat(0) = "{0:00:00}"
            dg_display.RowFormat(1) = "{0:00:00}"
            ' Rows 2 to 5 hold the range bytes, shown as whole numbers.
            dg_display.RowFormat(2) = "{0:0}"
            dg_display.RowFormat(3) = "{0:0}"
            dg_display.RowFormat(4) = "{0:0}"
            dg_display.RowFormat(5) = "{0:0}"

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_MIXED::DisplayDataGrid5")
            Return False
        End Try
    End Function
    '-----------------------------------------------------------------------------
    ' End function DisplayDataGrid
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : SetRowsAndColsNum
    ' DateTime   : 31/01/2015 20:49
    ' Purpose    : Set num of cols and rows in a table
    '-----------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()
        ' Rows are begin time, end time, female range pair and male range pair, each in a label
        ' column and a value column.
        m_intTableTotalRows = 6
        m_intTableTotalColumns = 2
    End Sub
    '-----------------------------------------------------------------------------
    ' End function SetRowsAndColsNum
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    ' Procedure  : ConvertDataFromStructureToDataTable
    ' DateTime   : 31/01/2015 20:47
    '-----------------------------------------------------------------------------

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Try
            ' Labels come from the keys PPE_Scale_Mixed0 to PPE_Scale_Mixed5, built by appending
            ' the row index.
            For index As Integer = 0 To m_intTableTotalRows - 1
                dg_table(index, 0) = Language("PPE_Scale_Mixed" & index)
            Next
            ' Dereferences m_objScaleTimes without a check; if InitializeTable has not run, the
            ' exception is caught and the rows after this point stay unfilled.
            dg_table(0, 1) = Utilities.FromNumToTime(m_objScaleTimes.BeginTime)
            dg_table(1, 1) = Utilities.FromNumToTime(m_objScaleTimes.EndTime)
            ' Grid order is female then male, the reverse of the buffer order in CopyDataVer6.
            dg_table(2, 1) = scale_mixed.Female_Range(0)
            dg_table(3, 1) = scale_mixed.Female_Range(1)
            dg_table(4, 1) = scale_mixed.Male_Range(0)
            dg_table(5, 1) = scale_mixed.Male_Range(1)

            ' Runs only after every cell is set; the validation code restores rejected cells from
            ' help_array.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_MIXED::UpdateDataGridVer5")
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    ' End function ConvertDataFromStructureToDataTable
    '-----------------------------------------------------------------------------
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' AbortTransmit is never changed here, so it keeps the caller's value.
        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Reverses UpdateDataGridVer6: the times go back through FromTimeToNum into ScaleTimes, and
    ''' the four range bytes are read from the display grid.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Try
            m_objScaleTimes.BeginTime = Utilities.FromTimeToNum(dg_table(0, 1))
            m_objScaleTimes.EndTime = Utilities.FromTimeToNum(dg_table(1, 1))
            ' Each cell is converted to Byte on assignment; a value above 255 throws, and because
            ' assignments run in order, the fields before it are already written when the catch
            ' shows the message.
            scale_mixed.Female_Range(0) = dg_display(2, 1)
            scale_mixed.Female_Range(1) = dg_display(3, 1)
            scale_mixed.Male_Range(0) = dg_display(4, 1)
            scale_mixed.Male_Range(1) = dg_display(5, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_MIXED::UpdateStructVer5")
        End Try

    End Sub

    '-----------------------------------------------------------------------------
    ' End function UpdateStruct
    '-----------------------------------------------------------------------------


    '-----------------------------------------------------------------------------
    ' Procedure  : ValueValidation
    ' DateTime   : 31/01/2015 20:57
    '-----------------------------------------------------------------------------

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Passes the edited cell's position to the version 6 check; other versions accept any
        ' input.
        If Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        End If
    End Sub

    '-----------------------------------------------------------------------------
    ' End function ValueValidation
    '-----------------------------------------------------------------------------

End Class
