Imports DalnoMex

''' <summary>
''' One hot key window: a read-only table of live values of one house, read again and again by
''' the controller's clsHotKeysManager. The site (clsSite.CreateHotKey / ReadHotKeyCompleteOK)
''' fills dt through dgTable and shows it through dgDisplay; closing the window tells the site
''' through CloseFormHandler, with {HotKeyNumber, HouseID}.
''' </summary>
Public Class FrmHotKeys

    Public dt As DataTable
    Public dgTable As datagridTable
    Public dgFormat As New datagridFormat
    Public dgDisplay As datagridDisplay
    Public HotKeyNumber As Integer
    Public HouseID As Integer
    ''' <summary>
    ''' Called when the user closes the window, with {HotKeyNumber, HouseID}.
    ''' </summary>
    Public CloseFormHandler As Func(Of Integer(), Boolean)

    Public Sub New()
        InitializeComponent()
        dgDisplay = New datagridDisplay(datagrid, lblGridCaption, dgFormat)
    End Sub

    Public ReadOnly Property MainGridCaptionLabelHeight As Integer
        Get
            Return lblGridCaption.Height
        End Get
    End Property

    ''' <summary>
    ''' Sizes the grid to the table (TotalRows x TotalColumns), under the caption (and the upper
    ''' info line when the table shows one), and fits the window around it.
    ''' </summary>
    Public Sub BuildFormLayout(ByVal TotalRows As Integer, ByVal TotalColumns As Integer, ByVal Caption As String, ByVal ShowColumnsHeader As Boolean, ByVal ShowUpLabel As Boolean)
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0
        datagrid.ColumnHeadersVisible = ShowColumnsHeader
        For intCol As Integer = 0 To Math.Min(TotalColumns, datagrid.Columns.Count) - 1
            If datagrid.Columns(intCol).Visible Then intWidth += datagrid.Columns(intCol).Width
        Next
        If ShowColumnsHeader Then intHeight = datagrid.ColumnHeadersHeight
        For intRow As Integer = 0 To Math.Min(TotalRows, datagrid.Rows.Count) - 1
            If datagrid.Rows(intRow).Visible Then intHeight += datagrid.Rows(intRow).Height
        Next
        lblUpperInfo.Visible = ShowUpLabel
        lblUpperInfo.Text = Caption
        lblGridCaption.Text = Caption
        lblGridCaption.Top = If(ShowUpLabel, lblUpperInfo.Bottom, lblUpperInfo.Top)
        datagrid.ScrollBars = ScrollBars.None
        datagrid.Top = lblGridCaption.Top + MainGridCaptionLabelHeight
        datagrid.Width = intWidth + 3
        datagrid.Height = intHeight + 3
        lblGridCaption.Width = datagrid.Width
        lblUpperInfo.Width = datagrid.Width
        ' The site hides the grid while the first read is on; it shows once laid out.
        datagrid.Show()
        LocateDownGrid()
    End Sub

    ''' <summary>
    ''' Shows the table's lower grid (a copy of its data) under the main grid.
    ''' </summary>
    Public Sub ConfigureDownGrid(ByVal DownGridProperties As GridProperties)
        datagrid2.DataSource = Nothing
        datagrid2.Columns.Clear()
        If DownGridProperties.Data Is Nothing Then
            datagrid2.Visible = False
        Else
            datagrid2.DataSource = DownGridProperties.Data.Copy
            datagrid2.ColumnHeadersVisible = DownGridProperties.ShowColumnsHeaders
            datagrid2.Visible = True
        End If
        LocateDownGrid()
    End Sub

    ''' <summary>
    ''' The hot key table calls this (UpdateLowerGridMethod) on each refresh, also off the UI thread.
    ''' </summary>
    Public Sub UpdateDownGrid(ByVal DownGridProperties As GridProperties)
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateDownGridDelegate(AddressOf UpdateDownGrid), New Object() {DownGridProperties})
        Else
            ConfigureDownGrid(DownGridProperties)
        End If
    End Sub

    Private Sub LocateDownGrid()
        Dim intBottom As Integer = datagrid.Bottom
        If datagrid2.Visible Then
            Dim intHeight As Integer = If(datagrid2.ColumnHeadersVisible, datagrid2.ColumnHeadersHeight, 0)
            For Each row As DataGridViewRow In datagrid2.Rows
                intHeight += row.Height
            Next
            datagrid2.Left = datagrid.Left
            datagrid2.Top = datagrid.Bottom + 6
            datagrid2.Width = datagrid.Width
            datagrid2.Height = intHeight + 3
            intBottom = datagrid2.Bottom
        End If
        Me.ClientSize = New Size(datagrid.Right + datagrid.Left, intBottom + 10)
    End Sub

    Private Sub FrmHotKeys_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If CloseFormHandler IsNot Nothing Then CloseFormHandler.Invoke(New Integer() {HotKeyNumber, HouseID})
    End Sub

    Private Sub datagrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles datagrid.DataError, datagrid2.DataError
        Utilities.WriteErrorToFile("FrmHotKeys", "datagrid_DataError", HouseID, 0, "e.ColumnIndex=" & e.ColumnIndex & vbTab & "e.RowIndex=" & e.RowIndex & vbTab & e.ToString, 0, False, "", False)
    End Sub

End Class
