' Sizes, colours and locks down a bound DataGridView so its rows and columns fit an available
' area. ConfigureGrid copies its arguments into fields, then runs row height and visible row
' count, grid height, column widths and overall width in that order, each step reading fields the
' earlier ones set. The scrollbar choice builds up in m_enumGridScrollBars and reaches the grid
' only after sizing. ConfigureGridForCompleteForm uses a fixed row height instead, and
' ConfigureGridCell swaps chosen cells for checkboxes. Fields persist between calls on one
' instance, so later calls see caption width, maximum width and flags left by earlier ones.
Imports DalnoMex
Imports TableSettings4_03
Imports TableSettings4_05
Imports TableSettings4_06

Public Class clsGridDesiner

#Region "Members & Properties"

    ''' <summary>
    ''' Used as the width added for a vertical scrollbar, not a height.
    ''' </summary>
    Private Const VERTICAL_SCROLL_HEIGHT As Integer = 17
    Private Const HORIZONTAL_SCROLL_HEIGHT As Integer = 17
    Private Const GRID_ROW_HEADER_WIDTH As Integer = 20

    Private Enum GridTargetData As Integer
        SettingTable = 0
        SetPointTable = 1
        HotKeyTable = 2
    End Enum

    Private Enum GridTopLocation As Integer
        Top = 0
        Center = 1
    End Enum

    Private m_objTheGrid As DataGridView
    Private m_intTableGridHeight As Integer
    Private m_intGridMaxAvailableHeight As Integer
    Private m_intGridTotalRows As Integer
    Private m_intNumberOfRowsToDisplay As Integer
    Private m_intGridRowHeight As Integer
    Private m_intGridTotalColumns As Integer
    ''' <summary>
    ''' Measured width per column, indexed by column position; cleared and rebuilt on each sizing
    ''' pass.
    ''' </summary>
    Private m_intArrayColumnsWidth As New List(Of Integer)
    Private m_intColumnMaxCalcWidth As Integer
    ''' <summary>
    ''' Both an input limit and an output: SetTheGridWidth may overwrite it with the computed width
    ''' before the grid width is set from it.
    ''' </summary>
    Private m_intGridMaxAvailableWidth As Integer
    Private m_enumGridScrollBars As ScrollBars = ScrollBars.None
    Private m_boolFitGridWidthToMax As Boolean
    Private m_intFixGridRowHeight As Integer
    Private m_intGridCaptionLengthInPixel As Integer
    Private m_objFont As Font
    Private m_objSize As New SizeF
    Private m_objGridProperties As GridProperties
    Private m_boolShowUpperInfoLabel As Boolean
    Private m_boolShowVentPanel As Boolean
    Private m_intVentPanelWidth As Integer
    ''' <summary>
    ''' Keyed by column index; when a column has an entry, its text replaces the cell values when
    ''' that column's width is measured.
    ''' </summary>
    Private m_strArraySpecialColumnsText As New SortedList(Of Integer, String)

#End Region

#Region "Methods"

    Public Sub ConfigureGrid(ByRef TheGrid As DataGridView, ByVal GridMaxAvailableHeight As Integer, ByVal GridMaxAvailableWidth As Integer,
                             ByVal GridTotalRows As Integer, ByVal SpecialColumnsText As SortedList(Of Integer, String), ByVal GridTotalColumns As Integer,
                             ByVal GridFont As Font, ByVal GridCaption As String, ByVal GridCaptionFont As Font,
                             ByVal ColumnsHeaderBackColor As Integer,
                             ByVal ColumnsHeaderForeColor As Integer,
                             ByVal RowHeaderBackColor As Integer,
                             ByVal OddRowsBackColor As Integer,
                             ByVal OddRowsForeColor As Integer,
                             ByVal EvenRowsBackColor As Integer,
                             ByVal EvenRowsForeColor As Integer,
                             Optional ByVal DisplayColumnsHeader As Boolean = True,
                             Optional ByVal EnableSorting As Boolean = False,
                             Optional ByVal ShowUpperInfoLabel As Boolean = False,
                             Optional ByVal ShowVentPanel As Boolean = False,
                             Optional ByVal FitWidthToMax As Boolean = False,
                             Optional ByVal FixRowHeight As Integer = 0,
                             Optional ByVal VentPanelWidth As Integer = -1)

        Try
            m_objTheGrid = TheGrid
            m_intGridMaxAvailableHeight = GridMaxAvailableHeight
            m_intGridMaxAvailableWidth = GridMaxAvailableWidth
            m_objTheGrid.Font = GridFont

            m_intGridTotalRows = GridTotalRows
            m_enumGridScrollBars = ScrollBars.None


            m_intGridTotalColumns = GridTotalColumns
            m_boolFitGridWidthToMax = FitWidthToMax
            m_intFixGridRowHeight = FixRowHeight

            m_boolShowUpperInfoLabel = ShowUpperInfoLabel
            m_boolShowVentPanel = ShowVentPanel
            m_intVentPanelWidth = VentPanelWidth

            ' A Nothing argument keeps whatever map this instance already holds.
            If SpecialColumnsText IsNot Nothing Then
                m_strArraySpecialColumnsText = SpecialColumnsText
            End If

            ' The grid stays hidden while its rows, sizes and styles change and is shown again
            ' only after styling.
            m_objTheGrid.Show()
            m_objTheGrid.Hide()

            m_objTheGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            m_objTheGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            m_objTheGrid.RowHeadersWidth = GRID_ROW_HEADER_WIDTH

            m_objTheGrid.ColumnHeadersVisible = DisplayColumnsHeader
            ' With an empty caption the caption width from an earlier call on this instance stays
            ' in the field, and SetTheGridWidth still widens to it.
            If GridCaption <> "" Then
                GridCaptionLengthInPixel(GridCaption, GridCaptionFont)
            End If

            ' Must run before the scrollbar assignment below, since the sizing steps decide which
            ' bars are needed.
            ConfigureGirdSizeAndLocation()
            m_objTheGrid.ScrollBars = m_enumGridScrollBars

            SetGridColor(ColumnsHeaderBackColor, ColumnsHeaderForeColor, RowHeaderBackColor, OddRowsBackColor, OddRowsForeColor, EvenRowsBackColor, EvenRowsForeColor)


            ' This clears sorting on every column, so the loop below must come after it to
            ' re-enable sorting on the shown columns.
            DisableGridSizingAndSortingCapabilities()

            m_objTheGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            m_objTheGrid.Show()

            For ColInd As Integer = 0 To m_intGridTotalColumns - 1
                If EnableSorting Then
                    m_objTheGrid.Columns(ColInd).SortMode = DataGridViewColumnSortMode.Automatic
                Else
                    m_objTheGrid.Columns(ColInd).SortMode = DataGridViewColumnSortMode.NotSortable
                End If
            Next

            ' The first cell of the last row is selected only when TableObj.SelectLastRow is True.
            If TableObj IsNot Nothing Then
                If m_objTheGrid.Rows.Count > 0 Then
                    m_objTheGrid.Rows(m_objTheGrid.Rows.Count - 1).Cells(0).Selected = TableObj.SelectLastRow
                End If
            End If

            If m_intGridTotalColumns > 0 Then
                ' DataTable columns past GridTotalColumns stay bound but hidden; this assumes the
                ' DataSource is a DataTable.
                For ColInd As Integer = m_intGridTotalColumns To CType(m_objTheGrid.DataSource, DataTable).Columns.Count - 1
                    m_objTheGrid.Columns(ColInd).Visible = False
                Next
                m_objTheGrid.Focus()
            Else
                m_objTheGrid.Visible = False
            End If

        Catch ex As Exception
            ' Errors are logged and swallowed; a failure after the Hide call leaves the grid
            ' hidden.
            Utilities.WriteErrorToFile("clsGridDesiner", "SetTablesForm", 0, 0, ex.ToString)
        End Try

    End Sub


    Private Sub ConfigureGirdSizeAndLocation()

        CalculateGridRowHeightAndNOFRowsToAvailableToDisplay()

        SetGridHeight()

        SetGridColumnWidth()

        SetTheGridWidth()

    End Sub

    ''' <summary>
    ''' Prefers rows three font sizes tall, falls back to a row height that squeezes all rows in,
    ''' then to two font sizes with a vertical scrollbar. Each maximum subtracts one row for the
    ''' column header. Example with font 10 and height 400: limits are 12 and 19 rows. 8 rows get
    ''' height 30; 15 rows get Fix(400/16)=25; 40 rows get height 20 with 18 shown and a scrollbar.
    ''' </summary>
    Private Sub CalculateGridRowHeightAndNOFRowsToAvailableToDisplay()
        Dim RowFontSize As Integer
        Dim MaxPossibleRowsPerForm3 As Integer
        Dim MaxPossibleRowsPerForm2 As Integer

        RowFontSize = config_set.font_set.Tables_FontSize(config_set.comm_set.conn_type)

        If m_intFixGridRowHeight = 0 Then
            MaxPossibleRowsPerForm3 = Fix(m_intGridMaxAvailableHeight / (3 * RowFontSize)) - 1
            MaxPossibleRowsPerForm2 = Fix(m_intGridMaxAvailableHeight / (2 * RowFontSize)) - 1

            If m_intGridTotalRows <= MaxPossibleRowsPerForm3 Then
                m_intGridRowHeight = 3 * RowFontSize
                m_intNumberOfRowsToDisplay = m_intGridTotalRows
            ElseIf m_intGridTotalRows <= MaxPossibleRowsPerForm2 Then
                ' Dividing by rows plus one leaves room for the header, which gets the same height
                ' below.
                m_intGridRowHeight = Fix(m_intGridMaxAvailableHeight / (m_intGridTotalRows + 1))
                m_intNumberOfRowsToDisplay = m_intGridTotalRows
            Else
                m_intGridRowHeight = 2 * RowFontSize
                m_intNumberOfRowsToDisplay = MaxPossibleRowsPerForm2 - 1
                ' A very small available height can make the count zero or negative; then all rows
                ' are kept and no scrollbar is set.
                If m_intNumberOfRowsToDisplay <= 0 Then
                    m_intNumberOfRowsToDisplay = m_intGridTotalRows
                Else
                    m_enumGridScrollBars = ScrollBars.Vertical
                End If
            End If
        Else
            m_intGridRowHeight = m_intFixGridRowHeight
            m_intNumberOfRowsToDisplay = m_intGridTotalRows
        End If

        m_objTheGrid.ColumnHeadersHeight = m_intGridRowHeight


        ' Assumes the grid already holds at least GridTotalRows rows.
        For RowInd As Integer = 0 To m_intGridTotalRows - 1
            m_objTheGrid.Rows(RowInd).Height = m_intGridRowHeight
        Next

    End Sub


    Private Sub SetGridHeight()
        ' Example: 8 rows of 30 give 243, plus a 30-pixel header when visible gives 273.
        ' SetTheGridWidth may still add horizontal scrollbar height afterwards.
        m_objTheGrid.Height = (m_intNumberOfRowsToDisplay * m_intGridRowHeight) + 3
        If m_objTheGrid.ColumnHeadersVisible Then
            m_objTheGrid.Height += m_objTheGrid.ColumnHeadersHeight
        End If

    End Sub

    Private Sub SetGridColumnWidth()
        m_intArrayColumnsWidth.Clear()
        If m_intGridTotalColumns = 0 Then
            Exit Sub
        End If

        m_objFont = m_objTheGrid.Font

        ' The header pass must come first: it appends one entry per column, and the cell pass only
        ' raises those entries.
        GetGridColumnHeaderWidthInPixel()

        GetGridLongestColumnWidthInPixel()

        For ColInd As Integer = 0 To m_intGridTotalColumns - 1
            ' Each column gets its widest measured text plus GRID_ROW_HEADER_WIDTH pixels of
            ' padding.
            m_objTheGrid.Columns(ColInd).Width = m_intArrayColumnsWidth(ColInd) + GRID_ROW_HEADER_WIDTH
        Next
    End Sub

    ''' <summary>
    ''' Spreads extra width evenly over the columns, and the last column takes what the even share
    ''' leaves. Example: adding 40 to three columns gives 13, 13 and 14.
    ''' </summary>
    Public Sub RefitColumnsWidth(ByVal NewGridWidth As Integer, ByVal CurrentGridWidth As Integer, Optional ByRef Grid As DataGridView = Nothing)
        Dim widthToAdd As Integer

        If Grid IsNot Nothing Then
            m_objTheGrid = Grid
        End If

        If NewGridWidth > CurrentGridWidth Then
            widthToAdd = NewGridWidth - CurrentGridWidth
        Else
            ' When the new width is not larger, the whole NewGridWidth is added rather than a
            ' difference.
            widthToAdd = NewGridWidth
        End If

        Dim incremetWidth As Integer = Fix(widthToAdd / m_intGridTotalColumns)

        Dim Ind As Integer

        ' After this loop Ind points at the last column, which the next line widens.
        For Ind = 0 To m_intGridTotalColumns - 2
            m_objTheGrid.Columns(Ind).Width += incremetWidth
        Next
        m_objTheGrid.Columns(Ind).Width += widthToAdd - IIf(Ind > 1, incremetWidth * Ind, widthToAdd - incremetWidth)

    End Sub


    ''' <summary>
    ''' Sums column widths, row header and any vertical bar, then widens to the caption or vent
    ''' panel width. It then adds a horizontal bar, adopts the computed width, or stretches columns
    ''' to the maximum, depending on the limit and m_boolFitGridWidthToMax. Example: columns 100 and
    ''' 120, header 20 and a vertical bar give 257; a 297-pixel caption adds 20 to each column.
    ''' </summary>
    Private Sub SetTheGridWidth()
        Dim ActualWidth As Integer

        If m_intGridTotalColumns = 0 Then
            Exit Sub
        End If

        For ColInd As Integer = 0 To m_intGridTotalColumns - 1
            ActualWidth += m_objTheGrid.Columns(ColInd).Width
        Next

        ActualWidth += m_objTheGrid.RowHeadersWidth

        If m_enumGridScrollBars = ScrollBars.Vertical Then
            ActualWidth += VERTICAL_SCROLL_HEIGHT
        End If

        If ActualWidth < m_intGridCaptionLengthInPixel Then
            RefitColumnsWidth(m_intGridCaptionLengthInPixel, ActualWidth)
            ActualWidth = m_intGridCaptionLengthInPixel
        End If
        If m_boolShowVentPanel Then
            If ActualWidth < m_intVentPanelWidth Then
                RefitColumnsWidth(m_intVentPanelWidth, ActualWidth)
                ActualWidth = m_intVentPanelWidth
            End If
        End If

        ' A limit of zero or less means no limit, so the wide case falls to the branch below and
        ' the grid just takes its computed width.
        If ActualWidth > m_intGridMaxAvailableWidth And m_intGridMaxAvailableWidth > 0 Then
            If m_enumGridScrollBars = ScrollBars.Vertical Then
                m_enumGridScrollBars = ScrollBars.Both
            Else
                m_enumGridScrollBars = ScrollBars.Horizontal
                ' Only the horizontal-only case grows the height here; when both bars show, the
                ' vertical bar already limits the rows.
                m_objTheGrid.Height += HORIZONTAL_SCROLL_HEIGHT
            End If
            If m_intFixGridRowHeight > 0 Then
                m_objTheGrid.Height += HORIZONTAL_SCROLL_HEIGHT
            End If

        ElseIf ActualWidth > m_intGridMaxAvailableWidth Then
            m_intGridMaxAvailableWidth = ActualWidth
        ElseIf Not m_boolFitGridWidthToMax Then
            ' Without fit-to-max, the grid shrinks to its content instead of filling the available
            ' width.
            m_intGridMaxAvailableWidth = ActualWidth
        ElseIf ActualWidth < m_intGridMaxAvailableWidth Then
            RefitColumnsWidth(m_intGridMaxAvailableWidth, ActualWidth)
        End If

        m_objTheGrid.Width = m_intGridMaxAvailableWidth + 2

        ' A single column is stretched to fill the grid less the row header, the 2-pixel margin
        ' and any vertical bar.
        If m_intGridTotalColumns = 1 Then
            m_objTheGrid.Columns(0).Width = m_objTheGrid.Width - IIf(m_objTheGrid.RowHeadersVisible, m_objTheGrid.RowHeadersWidth, 0) - 2
            If m_enumGridScrollBars = ScrollBars.Vertical Or m_enumGridScrollBars = ScrollBars.Both Then
                m_objTheGrid.Columns(0).Width -= VERTICAL_SCROLL_HEIGHT
            End If
        End If
    End Sub

    ''' <summary>
    ''' Measures each header in the grid font plus 2 pixels and 10 more for a bold font. Headers
    ''' containing "Column" are not measured, and IntLen is not reset per column, so such a column
    ''' takes the previous value (0 for the first).
    ''' </summary>
    Private Sub GetGridColumnHeaderWidthInPixel()
        Dim HeaderText As String
        Dim IntLen As Integer

        For ColInd As Integer = 0 To m_intGridTotalColumns - 1
            m_objTheGrid.Columns(ColInd).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Dim dt As DataTable = m_objTheGrid.DataSource
            HeaderText = m_objTheGrid.Columns(ColInd).HeaderText
            If Not HeaderText.Contains("Column") Then
                IntLen = g_frmMainForm.GetStringLengthInPixel(HeaderText, m_objTheGrid.Font) + 2
            End If

            If m_objFont.Bold Then
                IntLen += 10
            End If
            m_intArrayColumnsWidth.Add(IntLen)
        Next
    End Sub

    Private Sub GetGridLongestColumnWidthInPixel()
        Dim Text As String
        Dim IntLen As Integer
        Dim IntAddLen As Integer = 0

        ' Walks every cell and keeps the widest text per column; a missing DataSource ends the
        ' scan, and columns past the table's count or DBNull values are skipped.
        For RowInd As Integer = 0 To m_intGridTotalRows - 1
            For ColInd As Integer = 0 To m_intGridTotalColumns - 1
                IntAddLen = 0
                If m_objTheGrid.DataSource Is Nothing Then
                    Exit Sub
                End If
                If CType(m_objTheGrid.DataSource, DataTable).Columns.Count > ColInd Then
                    If Not IsDBNull(CType(m_objTheGrid.DataSource, DataTable).Rows(RowInd)(ColInd)) Then
                        Text = CType(m_objTheGrid.DataSource, DataTable).Rows(RowInd)(ColInd)
                        If m_strArraySpecialColumnsText.Keys.Contains(ColInd) Then
                            Text = m_strArraySpecialColumnsText(ColInd)
                        End If
                        IntLen = g_frmMainForm.GetStringLengthInPixel(Text, m_objTheGrid.Font)
                        ' Combo box cells get GRID_ROW_HEADER_WIDTH extra pixels over their text
                        ' width.
                        If m_objTheGrid.Rows(RowInd).Cells(ColInd).GetType.Name = "DataGridViewComboBoxCell" Then
                            IntAddLen = GRID_ROW_HEADER_WIDTH
                        End If
                        m_intArrayColumnsWidth(ColInd) = Utilities.GetMaxValue(m_intArrayColumnsWidth(ColInd), IntLen + IntAddLen)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The integers are ARGB values. The default row style covers rows 0, 2, 4…, and the
    ''' alternating style covers rows 1, 3…, so "odd" and "even" count rows from one.
    ''' </summary>
    Private Sub SetGridColor(ByVal ColumnsHeaderBackColor As Integer, ByVal ColumnsHeaderForeColor As Integer, ByVal RowHeaderBackColor As Integer, ByVal OddRowsBackColor As Integer, ByVal OddRowsForeColor As Integer, ByVal EvenRowsBackColor As Integer, ByVal EvenRowsForeColor As Integer)

        m_objTheGrid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(ColumnsHeaderBackColor)
        m_objTheGrid.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(ColumnsHeaderForeColor)

        m_objTheGrid.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(RowHeaderBackColor)

        m_objTheGrid.RowsDefaultCellStyle.BackColor = Color.FromArgb(OddRowsBackColor)
        m_objTheGrid.RowsDefaultCellStyle.ForeColor = Color.FromArgb(OddRowsForeColor)

        m_objTheGrid.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(EvenRowsBackColor)
        m_objTheGrid.AlternatingRowsDefaultCellStyle.ForeColor = Color.FromArgb(EvenRowsForeColor)
    End Sub

    Private Sub DisableGridSizingAndSortingCapabilities()
        ' Applies to every grid column, hidden ones included, not just the first GridTotalColumns.
        For ColInd As Integer = 0 To m_objTheGrid.Columns.Count - 1
            m_objTheGrid.Columns(ColInd).SortMode = DataGridViewColumnSortMode.NotSortable
            m_objTheGrid.Columns(ColInd).Resizable = DataGridViewTriState.False
        Next

        m_objTheGrid.AllowUserToAddRows = False
        m_objTheGrid.AllowUserToResizeRows = False
        m_objTheGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        m_objTheGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        m_objTheGrid.MultiSelect = False
    End Sub

    ''' <summary>
    ''' The result goes to m_intGridCaptionLengthInPixel, which the width steps read, with 30 pixels
    ''' of margin.
    ''' </summary>
    Private Function GridCaptionLengthInPixel(ByVal CaptionText As String, ByVal CaptionFont As Font) As Long

        m_intGridCaptionLengthInPixel = g_frmMainForm.GetStringLengthInPixel(CaptionText, CaptionFont) + 30
    End Function

    ''' <summary>
    ''' Without definitions nothing changes. Each definition must name an existing row and column.
    ''' </summary>
    Public Sub ConfigureGridCell(ByRef TheGrid As DataGridView, ByVal TheGridProperties As GridProperties)
        m_objTheGrid = TheGrid

        m_objGridProperties = TheGridProperties
        If m_objGridProperties.GridCellsDefinition Is Nothing Then
            Exit Sub
        End If

        Dim GridCell As GridCellDefinition
        Dim ind As Integer
        Dim CheckBoxCell As DataGridViewCheckBoxCell

        For ind = 0 To m_objGridProperties.GridCellsDefinition.Count - 1

            GridCell = m_objGridProperties.GridCellsDefinition(ind)

            Select Case GridCell.CellType
                Case GridCellType.Checkbox
                    CheckBoxCell = New DataGridViewCheckBoxCell
                    ' Checkbox cells store the strings "1" and "0" rather than Boolean values.
                    CheckBoxCell.TrueValue = "1"
                    CheckBoxCell.FalseValue = "0"
                    m_objTheGrid.Rows(GridCell.CellRow).Cells(GridCell.CellColumn) = CheckBoxCell
                Case GridCellType.Combobox

            End Select
            ' Read-only is applied to every defined cell, including combo box entries, which get
            ' no other change.
            m_objTheGrid.Rows(GridCell.CellRow).Cells(GridCell.CellColumn).ReadOnly = GridCell.IsReadOnly
        Next

    End Sub

    ''' <summary>
    ''' Lays out a grid at (0, 25) with fixed 2.5-font rows and no vertical scrollbar logic. Maximum
    ''' width, caption width and flags come from fields left by earlier calls on this instance. With
    ''' the default limit of zero, the grid takes its computed width plus 2.
    ''' </summary>
    Public Sub ConfigureGridForCompleteForm(ByRef TheGrid As DataGridView, ByRef GridContainerForm As Form, ByVal GridTotalRows As Integer, ByVal GridTotalColumns As Integer, Optional ByVal DisplayColumnsHeader As Boolean = True)
        m_objTheGrid = TheGrid
        m_intGridTotalRows = GridTotalRows
        m_enumGridScrollBars = ScrollBars.None
        m_intGridTotalColumns = GridTotalColumns

        m_objTheGrid.ScrollBars = ScrollBars.None
        m_objTheGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        m_objTheGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
        m_objTheGrid.RowHeadersWidth = GRID_ROW_HEADER_WIDTH
        m_objTheGrid.ColumnHeadersVisible = DisplayColumnsHeader
        m_objTheGrid.Visible = True

        SetHeightForSetPointAndHotKeysGrid()

        SetGridColumnWidth()

        SetTheGridWidth()
        m_objTheGrid.ScrollBars = m_enumGridScrollBars

        ' A caption wider than the grid widens only the first column by the shortfall.
        If m_intGridCaptionLengthInPixel > m_objTheGrid.Width Then
            m_objTheGrid.Columns(0).Width += m_intGridCaptionLengthInPixel - m_objTheGrid.Width
            m_objTheGrid.Width = m_intGridCaptionLengthInPixel
        End If

        ' Only password level LevelF makes the whole grid read-only; an unknown level leaves it
        ' unchanged.
        If mySite.m_objHouseInFocus.Value.PasswordLevel <> PasswordLevel.UnKnown Then
            If mySite.m_objHouseInFocus.Value.PasswordLevel = PasswordLevel.LevelF Then
                m_objTheGrid.ReadOnly = True
            End If
        End If

        m_objTheGrid.Left = 0
        m_objTheGrid.Top = 25

        ' Runs after sizing, so the header and row-header size modes enabled above are disabled
        ' again.
        DisableGridSizingAndSortingCapabilities()

        m_objTheGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub

    Private Sub SetHeightForSetPointAndHotKeysGrid()
        Dim RowFontSize As Integer
        RowFontSize = config_set.font_set.Tables_FontSize(config_set.comm_set.conn_type)

        ' Converting 2.5 × font size to Integer rounds half to even: font 9 gives 22, font 11
        ' gives 28.
        m_intGridRowHeight = 2.5 * RowFontSize
        For RowInd As Integer = 0 To m_intGridTotalRows - 1
            m_objTheGrid.Rows(RowInd).Height = m_intGridRowHeight
        Next
        m_objTheGrid.ColumnHeadersHeight = m_intGridRowHeight

        ' Unlike SetGridHeight, no 3-pixel margin is added, and every row is shown without
        ' scrolling.
        m_objTheGrid.Height = m_intGridTotalRows * m_intGridRowHeight
        If m_objTheGrid.ColumnHeadersVisible Then
            m_objTheGrid.Height += m_intGridRowHeight
        End If

    End Sub

#End Region

End Class
