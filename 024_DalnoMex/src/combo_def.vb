' Describes one combo box for a grid: its row, row count, value type, name, values, and whether it
' is already added.
Imports System.Windows.Forms

Public Structure combo_def
    Public grid_row As Integer
    Public nof_combo_rows As Integer

    Public type As Type

    Public name As String

    Public combo_values As Object

    Public ComboAlreadyAddedToGrid As Boolean
    Public Sub comboAddedToGrid()
        ComboAlreadyAddedToGrid = True
    End Sub
End Structure
