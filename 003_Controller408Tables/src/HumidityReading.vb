' Humidity reading table that keeps the base setup but resizes the reading array.
Imports DalnoMex
Public Class HumidityReading
    Inherits Ralsator.HumidityReading

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Indices 0 to 3 give four readings, replacing the base array.
        ReDim m_arrayIntHumidityRead(3)
    End Sub

End Class
