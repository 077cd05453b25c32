Imports DalnoMex

''' <summary>
''' STAND-IN for the fan profiles of the Jalbera drive: the air a fan model (JalberaDrive's VX51HR,
''' VX51HO, VX51HE, VX55HO, VX55HR) moves at each static pressure and drive speed. Those profiles
''' are the fan maker's data, which no file here holds, so AddProfile takes them (capacity in CFM
''' at full speed for a model and pressure) and GetFanProfile_CFM scales the capacity by the
''' speed percent, in the unit the program setup names (m3/h or CFM). A model without a profile
''' moves no air as far as the ventilation table knows (0).
''' </summary>
Public Class JalberaDriveFanAirCapCalc

    Private Const M3H_PER_CFM As Double = 1.699

    Private Shared ReadOnly m_dictProfiles As New Dictionary(Of String, Integer)

    Public Shared Sub AddProfile(ByVal FanType As Short, ByVal Pressure As FAN_PRESSURE, ByVal FullSpeedCFM As Integer)
        m_dictProfiles(FanType & "_" & Pressure) = FullSpeedCFM
    End Sub

    Public Function GetFanProfile_CFM(ByVal FanType As Short, ByVal Pressure As FAN_PRESSURE, ByVal SpeedPercent As Integer, ByVal Unit As CapcityUnits) As Integer
        Dim intFullSpeedCFM As Integer
        If Not m_dictProfiles.TryGetValue(FanType & "_" & Pressure, intFullSpeedCFM) Then Return 0
        Dim dblCFM As Double = intFullSpeedCFM * SpeedPercent / 100
        If Unit = CapcityUnits.M3H Then Return CInt(dblCFM * M3H_PER_CFM)
        Return CInt(dblCFM)
    End Function

End Class
