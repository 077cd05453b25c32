''' <summary>
''' Helper texts and visibility flags for vent panels. Nothing here keeps CycleHelperStrings and
''' ShowCycleHelpers the same length.
''' </summary>
Public Class VentPanelProperties
    Implements IDisposable

    Public Sub New()
        CycleHelperStrings = New List(Of String)
        ShowCycleHelpers = New List(Of Boolean)
    End Sub
    Public ShowCycleHelpers As List(Of Boolean)
    Public ShowTunnelHelper As Boolean = False
    Public ShowNaturalHelper As Boolean = False

    Public ShowCapacityHelper As Boolean = False

    Public CycleHelperStrings As List(Of String)
    Public ShowInfoHelper As Boolean = False
    Public TunnelHelperString As String = ""
    Public CapacityHelperString As String = ""
    Public NaturalHelperString As String = ""

    Public InfoHelperString As String = ""


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The lists are set to Nothing, so any later use throws. The flag makes a second call skip
        ' the Clear on Nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.CycleHelperStrings.Clear()
                Me.ShowCycleHelpers.Clear()
                Me.CycleHelperStrings = Nothing
                Me.ShowCycleHelpers = Nothing


            End If

        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
