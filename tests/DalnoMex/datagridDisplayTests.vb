Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

' Windows Forms under Mono runs on one thread at a time: the grid test and the Excel reader
' (which pumps messages) share this collection, so xunit runs them one after the other.
<Collection("WinForms")>
Public Class datagridDisplayTests
    ''' <summary>
    ''' As the program does it: the datagridTable's DataTable is the grid's DataSource, the
    ''' datagridFormat is sized from it, and the table class prepares the grid through the display.
    ''' </summary>
    <Fact>
    Public Sub ShowsTheTableValuesAndBringsEditsBack()
        Dim dt As New DataTable
        Dim dg_table As New datagridTable
        dg_table.Initialize(dt)
        dg_table.AddColumns(2)
        dg_table.AddRows(3)
        dg_table.AddData("Mode", 0)
        dg_table(0, 1) = "Yes"
        dg_table.Cell(1, 0) = "Band"
        dg_table.Cell(1, 1) = 3
        dg_table.Value(2, 1) = 930

        Using form As New Form
            Dim grid As New DataGridView
            Dim caption As New Label
            form.Controls.Add(grid)
            form.Controls.Add(caption)
            form.Show()
            grid.AllowUserToAddRows = False
            grid.DataSource = dt
            Dim dgFormat As New datagridFormat
            dgFormat.Initialize(dt)

            Dim dg_display As New datagridDisplay(grid, caption, dgFormat)
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(0, 1) = "No"
            dg_display.set_ComboCellList(0, 1, "Yes")
            dg_display.CellFormat(1, 1) = "{0:0.0}"
            dg_display.CellFormat(2, 1) = "{0:00:00}"

            Assert.Equal(3, grid.Rows.Count)
            Assert.Equal("Band", grid.Rows(1).Cells(0).FormattedValue)
            Assert.Equal("3.0", grid.Rows(1).Cells(1).FormattedValue)
            Assert.Equal("09:30", grid.Rows(2).Cells(1).FormattedValue)
            ' A combo box cell reads as the position of its value in the list.
            Assert.Equal(2, CType(grid.Rows(0).Cells(1), DataGridViewComboBoxCell).Items.Count)
            Assert.Equal(1, dg_display(0, 1))

            ' An edit in the grid reaches the table; the display reformats it as the main form does.
            grid.Rows(1).Cells(1).Value = "4.26"
            dg_display.set_CellFormat(1, 1, dg_display.get_CellFormat(1, 1))
            dg_display(0, 1) = 0
            grid.EndEdit()
            Assert.Equal("4.3", dg_table(1, 1))
            Assert.Equal("No", dg_table(0, 1))
        End Using
    End Sub
End Class
