' Names the 2.23 tables use for their command numbers, grid columns, table versions and chart
' settings. The values are the ones the tables hold elsewhere as numbers.

''' <summary>
''' Grid column indices, as HumidityFactor names them.
''' </summary>
Public Enum Column_Tags
    Column0 = 0
    Column1 = 1
    Column2 = 2
End Enum

''' <summary>
''' Table versions that Last100Weights tells apart.
''' </summary>
Public Enum table_version_num
    Ver1 = 1
    Ver9 = 9
End Enum

''' <summary>
''' Command number of the curtain levels set points (the 403 and 2.82 tables use 110 too).
''' </summary>
Public Enum e_CommandType
    cmdSys_Curtain_Levels = 110
End Enum

''' <summary>
''' Command number of the system parameters table: Sys_MinimumVentTimer and Sys_SoftMinMaxLevel
''' read their parts of it under 57.
''' </summary>
Public Enum TableCommandType
    SystemParameters = 57
End Enum

''' <summary>
''' Table command numbers FarmNet's 2.23 controller gives the empty table it hands on: the bird
''' inventory is 117, as its "Bird Inventory" menu sets it.
''' </summary>
Public Enum Commands
    BirdInventory = 117
End Enum

''' <summary>
''' History table numbers, as NewHistoryMortality reads mortality (88).
''' </summary>
Public Enum Table_Number_List
    History_Mortality = 88
End Enum

''' <summary>
''' Chart table index handed to ZalviNo.Chart, as in DalnoMex.table_index.
''' </summary>
Public Enum CHART_TYPE
    _FeedConversion = table_index.FeedConversion
End Enum

''' <summary>
''' Legend position argument of ZalviNo.Chart (it takes the controller id in that place, as 0).
''' </summary>
Public Enum CHART_LEGEND_POS
    OUTER = 0
End Enum
