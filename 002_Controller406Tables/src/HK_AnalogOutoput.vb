Imports Controller_405_Tables.Controller_403_Tables
Imports SolnoLio
Imports Ralsator
Public Class HK_AnalogOutoput
    Inherits Controller_405_Tables.HK_AnalogOutoput


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' This runs after the base setup, whose list already holds these numbers (7 to 12): the
        ' 4.06's names take their place. The key is built from the member name, e.g.
        ' "PP_AnalogOutput" & "VARIABLE_HEAT_1".
        For en As Analog_Outputs = Analog_Outputs.VARIABLE_HEAT_1 To Analog_Outputs.VARIABLE_STIR_FAN_4
            m_listStrAnalogOutput(en) = Language.Item("PP_AnalogOutput" & en.ToString)
        Next

    End Sub
End Class
