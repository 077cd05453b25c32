''' <summary>
''' Shared limits and scale factors: maximum day, relay layouts, device counts, screen rows and
''' curve size.
''' </summary>
Public Module modConsts
    Public Const MAX_DAY As Short = 500
    Public Const RELAY_LAYOUT As Integer = 28
    Public Const RELAY_LAYOUT_HP As Integer = 32
    ''' <summary>
    ''' Both factors use floating-point division, giving 2.55 and 5.1.
    ''' </summary>
    Public Const AD_HUM As Double = 255 / 100
    Public Const A_D_multiplier As Double = 1275 / 250

    Public Const TOTAL_STIR_FAN As Short = 15
    Public Const SENSORS_NUM As Short = 18
    Public Const TOTAL_HEATERS As Short = 6
    Public Const TOTAL_RAD_HEATERS As Short = 8

    Public Const TOTAL_LIGHT As Short = 1

    Public Const MAX_SCREEN_ROW As Short = 23
    Public Const TOTAL_EXT_SYS As Short = 4

    Public Const ALARM_TYPE As Short = 121

    Public Const CURVE_SIZE As Short = 30
End Module
