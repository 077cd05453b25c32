''' <summary>
''' Send to: copies the settings of the house in focus (the whole house, or only the set table
''' open on screen) to the houses checked here. The site sends them one house after another
''' (clsSite.SendTo) and reports each result in the grid.
''' </summary>
Public Class frmNewSendTo

    ''' <summary>
    ''' The table to send; Nothing sends the whole house.
    ''' </summary>
    Public _TableToSend As Object
    ''' <summary>
    ''' True while a set table is being sent to the other houses.
    ''' </summary>
    Public _SendToAllsetTable As Boolean = False
    ''' <summary>
    ''' Set when the window closes: the site stops before the next house.
    ''' </summary>
    Public kill_form As Boolean = False

    Private Sub frmNewSendTo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kill_form = False
        Me.Text = Language("COMMON_Send_To")
        btnSend.Text = Language("COMMON_Send")
        btnClose.Text = Language("COMMON_Close")
        clbHouses.Items.Clear()
        If mySite Is Nothing OrElse mySite.m_objHouseInFocus Is Nothing Then Exit Sub
        For Each control As cController In mySite.controllers_list
            If control.ControlNumber <> mySite.m_objHouseInFocus.Value.ControlNumber Then
                clbHouses.Items.Add(New HouseItem(control.ControlNumber, control.NameItem))
            End If
        Next
    End Sub

    Private Sub frmNewSendTo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        kill_form = True
    End Sub

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim listTargets As New List(Of Integer)
        For Each item As HouseItem In clbHouses.CheckedItems
            listTargets.Add(item.ControllerID)
        Next
        If listTargets.Count = 0 Then Exit Sub
        _SendToAllsetTable = SetTableObj IsNot Nothing
        mySite.SendTo(listTargets, mySite.m_objHouseInFocus.Value.ControlNumber)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the House/Result rows the site has filled so far (a copy: the site clears its rows
    ''' when the send ends, SendTo_Finish).
    ''' </summary>
    Public Sub UpdateReportResult(ByVal Results As DataTable)
        DataGridView1.DataSource = Results?.Copy()
    End Sub

    Private Class HouseItem
        Public ControllerID As Integer
        Public Name As String
        Public Sub New(ByVal ID As Integer, ByVal HouseName As String)
            ControllerID = ID
            Name = HouseName
        End Sub
        Public Overrides Function ToString() As String
            Return ControllerID.ToString & " - " & Name
        End Function
    End Class

End Class
