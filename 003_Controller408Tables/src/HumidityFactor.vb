' After the base initialization, resizes the humidity-factor array to four elements, indices 0 to
' 3. For breeder production, it also appends the egg-room label to the sensor text list.
Imports Ralsator

Public Class HumidityFactor
    Inherits Controller_406_Tables.HumidityFactor

    Public Sub New()

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' ReDim without Preserve discards any values the base initialization put in this array.
        ReDim m_arrayIntHumidityFactor(3)

        If m_enumProductionType = DalnoMex.PP_ProductionType.ppBreeders Then
            m_listSensorText.Add(Language("Temp_Def_EGG_ROOM"))
        End If

    End Sub

End Class
