Imports System.Drawing.Printing

''' <summary>
''' Prints a grid page by page through its PrintDocument: the page header, the grid's caption,
''' the column headers, as many rows as fit on the page, and a footer with the page number. The
''' form's PrintPage handler calls the parts in that order and asks PrintDataGrid whether rows
''' remain for another page.
''' </summary>
Public Class cPrinter

    Private m_objGrid As DataGridView
    Private m_objPrintDocument As PrintDocument
    Private m_objCaption As Label
    ''' <summary>
    ''' Next row to print, and the top of the free space on the page being printed.
    ''' </summary>
    Private m_intRowIndex As Integer
    Private m_sngY As Single
    Private m_objFont As New Font("Arial", 8)
    Private m_objHeaderFont As New Font("Arial", 10, FontStyle.Bold)

    Public PageHeader As String = ""
    Public PageNumber As Integer = 0

    Public Sub New(ByVal Grid As DataGridView, ByVal Document As PrintDocument, ByVal Caption As Label)
        m_objGrid = Grid
        m_objPrintDocument = Document
        m_objCaption = Caption
    End Sub

    ''' <summary>
    ''' Takes the grid to print and starts from its first row.
    ''' </summary>
    Public Sub BuildDataGrid(ByVal Grid As DataGridView)
        m_objGrid = Grid
        m_intRowIndex = 0
        PageNumber = 0
    End Sub

    ''' <summary>
    ''' The page and its margins in points (the page settings give 1/100 inch): the page is printed
    ''' in points, the unit in which libgdiplus places text whatever the page unit.
    ''' </summary>
    Private Const POINTS_PER_HUNDREDTH_INCH As Single = 0.72F

    Private ReadOnly Property Bounds As Rectangle
        Get
            Dim r As Rectangle = m_objPrintDocument.DefaultPageSettings.Bounds
            Return New Rectangle(CInt(r.X * POINTS_PER_HUNDREDTH_INCH), CInt(r.Y * POINTS_PER_HUNDREDTH_INCH), CInt(r.Width * POINTS_PER_HUNDREDTH_INCH), CInt(r.Height * POINTS_PER_HUNDREDTH_INCH))
        End Get
    End Property

    Private ReadOnly Property Margins As Margins
        Get
            Dim m As Margins = m_objPrintDocument.DefaultPageSettings.Margins
            Return New Margins(CInt(m.Left * POINTS_PER_HUNDREDTH_INCH), CInt(m.Right * POINTS_PER_HUNDREDTH_INCH), CInt(m.Top * POINTS_PER_HUNDREDTH_INCH), CInt(m.Bottom * POINTS_PER_HUNDREDTH_INCH))
        End Get
    End Property

    Public Sub PrintPageHeader(ByVal g As Graphics)
        g.PageUnit = GraphicsUnit.Point
        If PageNumber = 0 Then m_intRowIndex = 0
        PageNumber += 1
        m_sngY = Margins.Top
        g.DrawString(PageHeader, m_objFont, Brushes.Black, Margins.Left, m_sngY)
        m_sngY += m_objFont.GetHeight(g) * 2
    End Sub

    Public Sub PrintGridHeader(ByVal g As Graphics)
        If m_objCaption Is Nothing OrElse m_objCaption.Text = "" Then Exit Sub
        g.DrawString(m_objCaption.Text, m_objHeaderFont, Brushes.Black, Margins.Left, m_sngY)
        m_sngY += m_objHeaderFont.GetHeight(g) * 1.5F
    End Sub

    ''' <summary>
    ''' The visible columns share the printable width in the proportion of their widths on screen.
    ''' </summary>
    Private Function ColumnWidths() As List(Of Single)
        Dim widths As New List(Of Single)
        Dim sngTotal As Single = 0
        For Each col As DataGridViewColumn In m_objGrid.Columns
            If col.Visible Then sngTotal += col.Width
        Next
        Dim sngPrintable As Single = Bounds.Width - Margins.Left - Margins.Right
        For Each col As DataGridViewColumn In m_objGrid.Columns
            If col.Visible Then widths.Add(If(sngTotal > 0, col.Width * sngPrintable / sngTotal, 0))
        Next
        Return widths
    End Function

    Private Sub PrintRow(ByVal g As Graphics, ByVal Cells As List(Of String), ByVal RowFont As Font)
        Dim widths As List(Of Single) = ColumnWidths()
        Dim sngX As Single = Margins.Left
        Dim sngHeight As Single = RowFont.GetHeight(g) + 4
        For i As Integer = 0 To Math.Min(widths.Count, Cells.Count) - 1
            Dim cell As New RectangleF(sngX, m_sngY, widths(i), sngHeight)
            g.DrawRectangle(Pens.Black, cell.X, cell.Y, cell.Width, cell.Height)
            g.DrawString(Cells(i), RowFont, Brushes.Black, cell, New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip) With {.Trimming = StringTrimming.EllipsisCharacter})
            sngX += widths(i)
        Next
        m_sngY += sngHeight
    End Sub

    Public Sub PrintColsHeaders(ByVal g As Graphics)
        Dim headers As New List(Of String)
        For Each col As DataGridViewColumn In m_objGrid.Columns
            If col.Visible Then headers.Add(col.HeaderText)
        Next
        PrintRow(g, headers, m_objHeaderFont)
    End Sub

    ''' <summary>
    ''' Prints the rows that fit on this page; True while rows remain for the next page.
    ''' </summary>
    Public Function PrintDataGrid(ByVal g As Graphics) As Boolean
        Dim sngBottom As Single = Bounds.Height - Margins.Bottom - m_objFont.GetHeight(g) * 2
        While m_intRowIndex < m_objGrid.Rows.Count
            Dim row As DataGridViewRow = m_objGrid.Rows(m_intRowIndex)
            If row.IsNewRow Then
                m_intRowIndex += 1
                Continue While
            End If
            If m_sngY + m_objFont.GetHeight(g) + 4 > sngBottom Then Return True
            Dim cells As New List(Of String)
            For Each col As DataGridViewColumn In m_objGrid.Columns
                If col.Visible Then cells.Add(If(row.Cells(col.Index).FormattedValue, "").ToString)
            Next
            PrintRow(g, cells, m_objFont)
            m_intRowIndex += 1
        End While
        Return False
    End Function

    Public Sub PrintFooter(ByVal e As PrintPageEventArgs)
        Dim strFooter As String = PageNumber.ToString
        Dim sngWidth As Single = e.Graphics.MeasureString(strFooter, m_objFont).Width
        e.Graphics.DrawString(strFooter, m_objFont, Brushes.Black, (Bounds.Width - sngWidth) / 2, Bounds.Height - Margins.Bottom)
    End Sub

End Class
