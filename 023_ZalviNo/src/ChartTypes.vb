''' <summary>
''' Names of chart templates (the table index a Chart is built with) used by the controller table
''' parts; each stands for the DalnoMex.table_index entry of its table.
''' </summary>
Partial Public Class Chart
    Public Enum ChartTypes As Integer
        WEIGHT_CHART = DalnoMex.table_index.Last100Weight
        WaterHistoryTemplate = DalnoMex.table_index.HistoryWater
    End Enum
End Class

''' <summary>
''' Chart templates of the min/max level and control temperature tables.
''' </summary>
Public Enum StartRange As Integer
    SR_MinMax = DalnoMex.table_index.MinMaxLevelDay
    SR_ControlTemperature = DalnoMex.table_index.ControlTemperature
End Enum
