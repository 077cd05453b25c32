Imports System.Windows.Forms
Imports System.Drawing

Imports System

''' <summary>
''' Shows a controller table in a DataGridView. The grid is bound by the caller to the DataTable
''' of a datagridTable, so the values reach the grid, and edits reach the table, through the
''' binding. This class sets how the cells look: alignment, number formats (kept in the
''' datagridFormat), combo box and check box cells, header rows and the caption label above the
''' grid.
''' </summary>
Public Class datagridDisplay
    Private grid As DataGridView
    Private caption As Label
    Private format As datagridFormat
    Private captionFont As Font
    ' Sample texts per column, measured instead of the cell values when the column width is
    ' worked out (clsGridDesiner.ConfigureGrid).
    Private specialText As New SortedList(Of Integer, String)
    Private specialPresentation As New SortedList(Of Integer, Column_Special_Presentation)
    ' A new combo box cell holds its current value as its only item, so the value stays valid
    ' until the list is filled. The first ComboCellList call on the cell runs over that item.
    Private comboPlaceholder As New List(Of DataGridViewCell)

    Public Sub New()

    End Sub

    Public Sub New(ByVal datagrid As DataGridView, ByVal captionLabel As Label, ByVal dgFormat As datagridFormat)
        grid = datagrid
        caption = captionLabel
        format = dgFormat
    End Sub

    Public Sub Initialize(ByVal datagrid As DataGridView)
        grid = datagrid
        Reset()
    End Sub

    ''' <summary>
    ''' Sets the caption font and starts a new table: the special columns and combo lists of the
    ''' previous table are dropped.
    ''' </summary>
    Public Sub Initialize(ByVal fontName As String, ByVal fontSize As Single, ByVal fontStyle As FontStyle)
        Try
            captionFont = New Font(fontName, fontSize, fontStyle)
        Catch ex As Exception
        End Try
        Reset()
    End Sub

    Private Sub Reset()
        specialText = New SortedList(Of Integer, String)
        specialPresentation = New SortedList(Of Integer, Column_Special_Presentation)
        comboPlaceholder.Clear()
    End Sub

    Public Property TheDataGrid As DataGridView
        Get
            Return grid
        End Get
        Set(ByVal value As DataGridView)
            grid = value
        End Set
    End Property

    Public ReadOnly Property TheCaption As Label
        Get
            Return caption
        End Get
    End Property

    Public Property CaptionText As String
        Get
            Return caption.Text
        End Get
        Set(ByVal value As String)
            caption.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Places the caption label over the grid, as wide as the grid.
    ''' </summary>
    Public Sub ConfigureTheGridCaption(ByVal height As Integer, ByVal text As String, ByVal backColor As Integer, ByVal foreColor As Integer)
        If captionFont IsNot Nothing Then caption.Font = captionFont
        caption.AutoSize = False
        caption.Text = text
        caption.TextAlign = ContentAlignment.MiddleCenter
        caption.BackColor = Color.FromArgb(backColor)
        caption.ForeColor = Color.FromArgb(foreColor)
        caption.Height = height
        caption.Width = grid.Width
        caption.Left = grid.Left
        caption.Top = grid.Top - height
        caption.Visible = True
        caption.BringToFront()
    End Sub

    ''' <summary>
    ''' The value of a cell. For a combo box cell this is the position of its value in the list,
    ''' which is the number the controller stores. Without a column, the value column 1 is read.
    ''' </summary>
    Default Public Property Item(ByVal rownum As Integer, Optional ByVal colnum As Integer = 1) As Object
        Get
            Dim cell As DataGridViewCell = grid.Rows(rownum).Cells(colnum)
            If TypeOf cell Is DataGridViewComboBoxCell Then
                Return CType(cell, DataGridViewComboBoxCell).Items.IndexOf(cell.Value)
            End If
            Return cell.Value
        End Get
        Set(ByVal value As Object)
            Dim cell As DataGridViewCell = grid.Rows(rownum).Cells(colnum)
            ' A number given to a combo box cell picks the list entry at that position.
            If TypeOf cell Is DataGridViewComboBoxCell And Not TypeOf value Is String And IsNumeric(value) Then
                If value >= 0 And value < CType(cell, DataGridViewComboBoxCell).Items.Count Then
                    value = CType(cell, DataGridViewComboBoxCell).Items(value)
                End If
            End If
            cell.Value = value
        End Set
    End Property

    Public Property ColumnAlignment(ByVal colnum As Integer) As DataGridViewContentAlignment
        Get
            Return grid.Columns(colnum).DefaultCellStyle.Alignment
        End Get
        Set(ByVal value As DataGridViewContentAlignment)
            grid.Columns(colnum).DefaultCellStyle.Alignment = value
        End Set
    End Property

    Public Property ColumnWidth(ByVal colnum As Integer) As Integer
        Get
            Return grid.Columns(colnum).Width
        End Get
        Set(ByVal value As Integer)
            grid.Columns(colnum).Width = value
        End Set
    End Property

    Public Property RowColor(ByVal rownum As Integer) As Color
        Get
            Return grid.Rows(rownum).DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            grid.Rows(rownum).DefaultCellStyle.BackColor = value
        End Set
    End Property

    ' CellFormat, CellPresentation and ComboCellList take the row index first and the column index
    ' second, as every caller passes them. The callers that name the arguments (GlobalSettingXA)
    ' call the first one Column and the second one Row, so the parameters carry those names.

    ''' <summary>
    ''' The format is kept in the datagridFormat and applied to the cell at once: a numeric value
    ''' is written back formatted, e.g. "{0:0.0}" makes 3 into "3.0" and "{0:00:00}" makes 930
    ''' into "09:30". Text cells are left as they are.
    ''' </summary>
    Public Property CellFormat(ByVal Column As Integer, ByVal Row As Integer) As String
        Get
            Return format.CellFormat(Column, Row)
        End Get
        Set(ByVal value As String)
            format.CellFormat(Column, Row) = value
            ApplyFormat(Column, Row, value)
        End Set
    End Property

    Public Property ColumnFormat(ByVal colnum As Integer) As String
        Get
            Return format.ColumnFormat(colnum)
        End Get
        Set(ByVal value As String)
            format.ColumnFormat(colnum) = value
            Dim i As Integer
            For i = 0 To grid.Rows.Count - 1
                ApplyFormat(i, colnum, value)
            Next
        End Set
    End Property

    Public Property RowFormat(ByVal rownum As Integer) As String
        Get
            Return format.RowFormat(rownum)
        End Get
        Set(ByVal value As String)
            format.RowFormat(rownum) = value
            Dim i As Integer
            For i = 0 To grid.Columns.Count - 1
                ApplyFormat(rownum, i, value)
            Next
        End Set
    End Property

    Private Sub ApplyFormat(ByVal rownum As Integer, ByVal colnum As Integer, ByVal cellFormat As String)
        Try
            If cellFormat = "" Or rownum >= grid.Rows.Count Or colnum >= grid.Columns.Count Then Exit Sub
            Dim cell As DataGridViewCell = grid.Rows(rownum).Cells(colnum)
            If IsDBNull(cell.Value) Or cell.Value Is Nothing Then Exit Sub
            If IsNumeric(cell.Value) And Not TypeOf cell.Value Is Boolean Then
                cell.Value = String.Format(cellFormat, CDbl(cell.Value))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Puts a combo box or check box cell (or a plain text cell for Nothing) in place of the
    ''' cell, keeping its value. A DateTimePickerCell leaves the text cell; its date is edited by
    ''' the calendar the table opens on a click.
    ''' </summary>
    Public Property CellPresentation(ByVal Column As Integer, ByVal Row As Integer) As Object
        Get
            Return grid.Rows(Column).Cells(Row)
        End Get
        Set(ByVal value As Object)
            Dim newCell As DataGridViewCell
            If value Is Nothing Then
                newCell = New DataGridViewTextBoxCell
            ElseIf TypeOf value Is DataGridViewCheckBoxCell Then
                newCell = New FlagCheckBoxCell
            ElseIf TypeOf value Is DataGridViewCell Then
                newCell = value
            Else
                Exit Property
            End If
            Dim oldCell As DataGridViewCell = grid.Rows(Column).Cells(Row)
            Dim cellValue As Object = oldCell.Value
            comboPlaceholder.Remove(oldCell)
            grid.Rows(Column).Cells(Row) = newCell
            newCell = grid.Rows(Column).Cells(Row)
            If TypeOf newCell Is DataGridViewComboBoxCell Then
                If Not (cellValue Is Nothing Or IsDBNull(cellValue)) Then
                    CType(newCell, DataGridViewComboBoxCell).Items.Add(cellValue)
                    comboPlaceholder.Add(newCell)
                End If
            ElseIf TypeOf newCell Is DataGridViewCheckBoxCell Then
                ' A check box shows a flag: a stored number becomes True when it is not 0.
                If IsNumeric(cellValue) And Not TypeOf cellValue Is Boolean Then
                    newCell.Value = CDbl(cellValue) <> 0
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A check box whose value reads as a flag: the bound table's column holds text ("True",
    ''' "False", or a number that is a check when not 0), and Mono's check box draws a check only
    ''' for a Boolean value, whether set at the replacement or arriving later.
    ''' </summary>
    Private Class FlagCheckBoxCell
        Inherits DataGridViewCheckBoxCell
        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
            Dim value As Object = MyBase.GetValue(rowIndex)
            If TypeOf value Is String AndAlso (IsNumeric(value) OrElse Boolean.TryParse(value, Nothing)) Then Return CBool(value)
            Return value
        End Function
    End Class

    Public Sub SetCellPresentation(ByVal rownum As Integer, ByVal colnum As Integer, ByVal value As Object)
        CellPresentation(rownum, colnum) = value
    End Sub

    Public Property ColumnPresentation(ByVal colnum As Integer) As Object
        Get
            Return grid.Columns(colnum).CellTemplate
        End Get
        Set(ByVal value As Object)
            Dim i As Integer
            For i = 0 To grid.Rows.Count - 1
                If TypeOf value Is DataGridViewCell Then
                    CellPresentation(i, colnum) = CType(value, DataGridViewCell).Clone
                Else
                    CellPresentation(i, colnum) = value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Each set adds one entry to the list of the combo box cell, in the order of the calls.
    ''' </summary>
    Public Property ComboCellList(ByVal Column As Integer, ByVal Row As Integer) As String
        Get
            Return ComboItems(Column, Row)
        End Get
        Set(ByVal value As String)
            Dim combo As DataGridViewComboBoxCell = grid.Rows(Column).Cells(Row)
            If comboPlaceholder.Remove(combo) Then
                combo.Items.Clear()
            End If
            combo.Items.Add(value)
        End Set
    End Property

    ''' <summary>
    ''' Adds an entry like ComboCellList, but keeps the entries already in the list.
    ''' </summary>
    Public Property ComboCellListNoRunOver(ByVal rownum As Integer, ByVal colnum As Integer) As String
        Get
            Return ComboItems(rownum, colnum)
        End Get
        Set(ByVal value As String)
            Dim combo As DataGridViewComboBoxCell = grid.Rows(rownum).Cells(colnum)
            comboPlaceholder.Remove(combo)
            combo.Items.Add(value)
        End Set
    End Property

    Private Function ComboItems(ByVal rownum As Integer, ByVal colnum As Integer) As String
        Dim combo As DataGridViewComboBoxCell = grid.Rows(rownum).Cells(colnum)
        Return String.Join(vbCrLf, combo.Items.Cast(Of Object).Select(Function(x) x.ToString).ToArray)
    End Function

    ''' <summary>
    ''' Shows the row as a section title: read-only, with the title cell in bold and in the
    ''' colours of the column headers. The bold is of the font the cell draws in: under Mono the
    ''' grid's Font (the table font the layout sets) does not reach the cells.
    ''' </summary>
    Public Sub SetRowAsHeader(ByVal vertical_rows As Integer, Optional ByVal horizonta_columns As Integer = 0)
        Dim cell As DataGridViewCell = grid.Rows(vertical_rows).Cells(horizonta_columns)
        grid.Rows(vertical_rows).ReadOnly = True
        cell.Style.Font = New Font(cell.InheritedStyle.Font, FontStyle.Bold)
        cell.Style.BackColor = grid.ColumnHeadersDefaultCellStyle.BackColor
        cell.Style.ForeColor = grid.ColumnHeadersDefaultCellStyle.ForeColor
    End Sub

    ''' <summary>
    ''' Sample texts by column index, measured for the column width instead of the cell values.
    ''' </summary>
    Public ReadOnly Property SpecialColumnsText As SortedList(Of Integer, String)
        Get
            Return specialText
        End Get
    End Property

    Public Property SpecialColumnsText(ByVal colnum As Integer) As String
        Get
            If specialText.ContainsKey(colnum) Then Return specialText(colnum)
            Return ""
        End Get
        Set(ByVal value As String)
            specialText(colnum) = value
        End Set
    End Property

    ''' <summary>
    ''' Takes a sample text for the column width, or a Column_Special_Presentation.
    ''' </summary>
    Public Property ColumnSpecialPresentation(ByVal colnum As Integer) As Object
        Get
            If specialPresentation.ContainsKey(colnum) Then Return specialPresentation(colnum)
            Return SpecialColumnsText(colnum)
        End Get
        Set(ByVal value As Object)
            If TypeOf value Is Column_Special_Presentation Then
                specialPresentation(colnum) = value
            Else
                SpecialColumnsText(colnum) = CStr(value)
            End If
        End Set
    End Property

    Public Property ColumnSpecialPresentation(ByVal colnum As Integer, ByVal sampleText As String) As Column_Special_Presentation
        Get
            Return specialPresentation(colnum)
        End Get
        Set(ByVal value As Column_Special_Presentation)
            SpecialColumnsText(colnum) = sampleText
            specialPresentation(colnum) = value
        End Set
    End Property

    Public Function GetStringLengthInPixel(ByVal text As String) As Integer
        Try
            Using theGraphics As Graphics = grid.CreateGraphics()
                Return CInt(theGraphics.MeasureString(text, grid.Font).Width)
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The width of the visible columns and of the row headers.
    ''' </summary>
    Public ReadOnly Property ActualGridWidth As Integer
        Get
            Dim width As Integer = 0
            Dim i As Integer
            For i = 0 To grid.Columns.Count - 1
                If grid.Columns(i).Visible Then width += grid.Columns(i).Width
            Next
            If grid.RowHeadersVisible Then width += grid.RowHeadersWidth
            Return width
        End Get
    End Property
End Class

''' <summary>
''' For the callers that set a parameterized property through its setter method, e.g.
''' set_ComboCellList(row, column, text) or set_ItemFromTable(row, column, , value). VB hides a
''' property's own accessor methods, so these stand in for them.
''' </summary>
Public Module datagridAccessors
    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_ComboCellList(ByVal display As datagridDisplay, ByVal rownum As Integer, ByVal colnum As Integer, ByVal value As String)
        display.ComboCellList(rownum, colnum) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_CellPresentation(ByVal display As datagridDisplay, ByVal rownum As Integer, ByVal colnum As Integer, ByVal value As Object)
        display.CellPresentation(rownum, colnum) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_CellFormat(ByVal display As datagridDisplay, ByVal rownum As Integer, ByVal colnum As Integer, ByVal value As String)
        display.CellFormat(rownum, colnum) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function get_CellFormat(ByVal display As datagridDisplay, ByVal rownum As Integer, ByVal colnum As Integer) As String
        Return display.CellFormat(rownum, colnum)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_ColumnFormat(ByVal display As datagridDisplay, ByVal colnum As Integer, ByVal value As String)
        display.ColumnFormat(colnum) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_ColumnAlignment(ByVal display As datagridDisplay, ByVal colnum As Integer, ByVal value As DataGridViewContentAlignment)
        display.ColumnAlignment(colnum) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_ColumnPresentation(ByVal display As datagridDisplay, ByVal colnum As Integer, ByVal value As Object)
        display.ColumnPresentation(colnum) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_ColumnSpecialPresentation(ByVal display As datagridDisplay, ByVal colnum As Integer, ByVal sampleText As String, ByVal value As Column_Special_Presentation)
        display.ColumnSpecialPresentation(colnum, sampleText) = value
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub set_ItemFromTable(ByVal table As datagridTable, ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1, Optional ByVal value As Object = Nothing)
        table.ItemFromTable(rownum, colnum, InsertPos) = value
    End Sub
End Module
