''' <summary>
''' Extends the base temperature-definition table to 145 elements and adds sensor groups numbered
''' from 268, where EGG_ROOM is 268 and the groups after it run upward. GetSensorGroup passes codes
''' below 267 to the base and returns this enum's name for the rest. For example, 268 returns
''' "EGG_ROOM", while 267 has no member and returns "267".
''' </summary>
Public Class TempDefinition
    Inherits Controller_406_Tables.TempDefinition

    Protected Enum Temp_Sensors_Groups

        None
        Heaters
        Rad_Heaters
        Tunnels
        Exh_Fan
        Stir_Fan
        Cool
        Cool_Pad
        Foggers
        Curtains
        Ext_Sys
        Tunnel_Curtain

        EGG_ROOM = 268
        ATTIC
        OUTSIDE
        Third_BROOD
        Second_BROOD
        First_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL_SETTING

    End Enum

    Public Sub New()
        m_intNumberOfElementInTempDefinition = 145
    End Sub

    Protected Overrides Function GetSensorGroup(sensor As Short, Optional ByRef sensor_num As String = "") As String

        GetSensorGroup = CType(sensor, Temp_Sensors_Groups).ToString()

        If sensor < 267 Then
            Return MyBase.GetSensorGroup(sensor, sensor_num)
        Else
            Return GetSensorGroup
        End If


    End Function
End Class
