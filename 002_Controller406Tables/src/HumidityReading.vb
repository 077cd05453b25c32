''' <summary>
''' The Ralsator humidity reading table with a reading for each of the 4.06's three sensors (in 1,
''' in 2, out), as its HumidityFactor shows them.
''' </summary>
Public Class HumidityReading
    Inherits Ralsator.HumidityReading

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ReDim m_arrayIntHumidityRead(2)
    End Sub

End Class
