Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The tests that show forms run one at a time in this collection. When the last has run, the main
''' windows they left open are disposed here, so their tray icons are hidden before the test domain
''' unloads, and the forms no one holds are finalized while the message loop still runs (Mono's
''' finalizer of a NotifyIcon hangs when it runs at the unload).
''' </summary>
<CollectionDefinition("WinForms")>
Public Class WinFormsCollection
    Implements ICollectionFixture(Of OpenFormsCleanup)
End Class

Public Class OpenFormsCleanup
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            frm.Dispose()
        Next
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class
