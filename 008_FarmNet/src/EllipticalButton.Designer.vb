Partial Class EllipticalButton
    Inherits Control

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <DebuggerStepThrough>
    Private Sub InitializeComponent()
        Me.Name = "Elliptical Button"
        Me.Size = New Size(50, 50)
    End Sub

End Class
