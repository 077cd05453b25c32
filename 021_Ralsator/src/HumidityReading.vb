''' <summary>
''' Holds Single readings for table command 76. InitializeTable sizes the array, and CopyData passes
''' each element, from index 0 upward, to ElementConverterA along with conv_buf.
''' </summary>
Public Class HumidityReading
    Inherits SolnoLio.cPlatinumTable

    Protected m_arrayIntHumidityRead() As Single

    Default Public ReadOnly Property HumidityRead(ByVal index As Integer) As Single
        Get
            Return m_arrayIntHumidityRead(index)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 76

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' ReDim with upper bound 1 gives two readings, indexes 0 and 1. CopyData and the indexer
        ' both need this to have run, because the array is Nothing until then.
        ReDim m_arrayIntHumidityRead(1)
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim num_to_read As Integer = 1

        For i = 0 To m_arrayIntHumidityRead.Length - 1
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_arrayIntHumidityRead(i), data_direction, num_to_read)
        Next
    End Sub

End Class
