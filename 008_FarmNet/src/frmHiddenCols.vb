''' <summary>
''' Lists the houses hidden from the main screen (their columns' bits in
''' config_set.main_screen_set.hidden_columns) and shows again the ones the user checks.
''' </summary>
Public Class frmHiddenCols

    Private Sub frmHiddenCols_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Hidden_Cols")
        btnCancel.Text = Language("COMMON_Cancel")
        clbHiddenCols.Items.Clear()
        For Each controller As cController In mySite.controllers_list
            If controller.IsHidden Then
                ' Each item carries the controller's grid column, used later both to show the grid
                ' column and to find its bit in the mask.
                clbHiddenCols.Items.Add(New HiddenColumnItem(controller.ColumnIndexInMainScreenGrid, controller.NameItem))
            End If
        Next
    End Sub

    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim totalHidden As Integer = 0
        For Each item As HiddenColumnItem In clbHiddenCols.CheckedItems
            g_frmMainForm.grdMainShow.Columns(item.Column).Visible = True
            mySite.ShowController(CByte(item.Column))
            ' Column c maps to bit c - 1: for column 3, Val is 1 shifted by 2 = 4, and And Not 4
            ' clears only that bit in the current connection type's mask.
            Dim Val As Long = 1
            Val <<= item.Column - 1
            config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) = config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) And Not Val
        Next
        ' Counts the set bits for columns 1 up to the last controller's column; a mask of 5 (bits
        ' 0 and 2) gives 2 hidden columns.
        For i As Integer = 1 To mySite.controllers_list.Last.Value.ColumnIndexInMainScreenGrid
            If ((config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) >> i - 1) And 1) = 1 Then
                totalHidden += 1
            End If
        Next
        ' With no hidden columns left the status text is cleared.
        g_frmMainForm.StatusBarHiddenCols.Text = If(totalHidden = 0, "", totalHidden & " " & Language("COMMON_Hidden_Cols"))
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Class HiddenColumnItem
        Public Column As Integer
        Public Name As String
        Public Sub New(ByVal ColumnIndex As Integer, ByVal HouseName As String)
            Column = ColumnIndex
            Name = HouseName
        End Sub
        ''' <summary>
        ''' The checked list box shows each item by its ToString, so the house name is what the user
        ''' sees.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Class
