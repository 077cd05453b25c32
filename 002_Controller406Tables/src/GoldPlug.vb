Public Class GoldPlug
    Inherits Ralsator.GoldPlug
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Adds nothing beyond the Ralsator base table setup.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

End Class
