''' <summary>
''' Chooses which min/max level table to build from the setup's LevelControl mode. After
''' InitializeTable, it creates the table by name: "MinMaxLevelDay" for time-and-day, day and scale
''' modes, "MinMaxLevelByTime" for time, and "MinMaxLevelWeight" for weight. It then adjusts the
''' caption: day mode appends the with-curve text, weight mode replaces the caption and scale mode
''' prefixes it. A mode not listed leaves m_objActiveObject as it was, and that value is returned.
''' </summary>
Public Class MinMaxLevel
    Inherits cPlatinumTableFactoryWrapper

    Public Sub New()
    End Sub
    Public Overrides Function CreateTable(ByVal TablePreferncesSet As Object) As SolnoLio.cTable

        Me.InitializeTable(TablePreferncesSet, Nothing)

        Select Case m_objProgramSetup.LevelControl
            Case DalnoMex.LevelControl.TimeAndDayCurve
                Me.m_objActiveObject = Me.CreateObjectReference("MinMaxLevelDay", False, True)
            Case DalnoMex.LevelControl.TimeCurve
                Me.m_objActiveObject = Me.CreateObjectReference("MinMaxLevelByTime", False, True)
            Case DalnoMex.LevelControl.DayCurve
                Me.m_objActiveObject = Me.CreateObjectReference("MinMaxLevelDay", False, True)
                Me.m_strTableCaption &= " " & Language("PP_WithCurve")
            Case DalnoMex.LevelControl.WeightCurve
                Me.m_objActiveObject = Me.CreateObjectReference("MinMaxLevelWeight", False, True)
                Me.m_strTableCaption = Language("MinMaxLevelByWeightCaption")
            Case DalnoMex.LevelControl.Scale
                Me.m_objActiveObject = Me.CreateObjectReference("MinMaxLevelDay", False, True)
                Me.m_strTableCaption = Language("PP_Soft") & " " & Me.m_strTableCaption
        End Select
        Return Me.m_objActiveObject

    End Function
End Class
