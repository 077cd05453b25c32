Imports DalnoMex

''' <summary>
''' STAND-IN for the fan profiles of the Jalbera drive (compiled into PlatinumPro): the air a fan
''' model (JalberaDrive's VX51HR, VX51HO, VX51HE, VX55HO, VX55HR) moves at each static pressure
''' and drive speed. Those profiles are the fan maker's data, which no file here holds, so every
''' model moves no air as far as the ventilation table knows (0).
''' </summary>
Public Class JalberaDriveFanAirCapCalc

    Public Function GetFanProfile_CFM(ByVal FanType As Short, ByVal Pressure As FAN_PRESSURE, ByVal SpeedPercent As Integer, ByVal Unit As CapcityUnits) As Integer
        Return 0
    End Function

End Class
