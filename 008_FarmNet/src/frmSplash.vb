Imports DalnoMex

''' <summary>
''' The search screen: shown while the site pings the houses of the farm (clsSite.PrepareForSearch).
''' Each answer (found, not found) moves the bar and is listed; it closes itself when the ping of
''' all houses is done.
''' </summary>
Public Class frmSplash

    Private Sub frmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.ProductName
        lblSearch.Text = Language("COMMON_Search_Houses")
        prgSearch.Maximum = MAXIMUM_CONTROLLER_NUM
        AddHandler EventManagerObj.PingOK, AddressOf HouseFound
        AddHandler EventManagerObj.PingFailed, AddressOf HouseNotFound
        AddHandler EventManagerObj.PingToAllControllersFinished, AddressOf SearchDone
    End Sub

    Private Sub frmSplash_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler EventManagerObj.PingOK, AddressOf HouseFound
        RemoveHandler EventManagerObj.PingFailed, AddressOf HouseNotFound
        RemoveHandler EventManagerObj.PingToAllControllersFinished, AddressOf SearchDone
    End Sub

    ''' <summary>
    ''' The found event carries the house ID, the not-found event the ID minus one (clsSite.PingAndControllerCreation).
    ''' </summary>
    Private Sub HouseFound(ByVal PingData As Object)
        ShowHouse(CInt(CType(PingData, List(Of Object))(0)), True)
    End Sub

    Private Sub HouseNotFound(ByVal PingData As Object)
        ShowHouse(CInt(CType(PingData, List(Of Object))(0)) + 1, False)
    End Sub

    Private Sub ShowHouse(ByVal HouseID As Integer, ByVal Found As Boolean)
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Integer, Boolean)(AddressOf ShowHouse), HouseID, Found)
            Exit Sub
        End If
        prgSearch.Value = Math.Min(Math.Max(HouseID, 0), prgSearch.Maximum)
        lblHouse.Text = Language("COMMON_House") & " " & HouseID
        If Found Then lstFound.Items.Add(Language("COMMON_House") & " " & HouseID)
    End Sub

    Private Sub SearchDone(ByVal PingData As Object)
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Object)(AddressOf SearchDone), PingData)
            Exit Sub
        End If
        Me.Close()
    End Sub

End Class
