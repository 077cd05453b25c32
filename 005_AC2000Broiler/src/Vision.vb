Imports DalnoMex

''' <summary>
''' Status of the house's devices for the vision display: the stir fans, the heaters (heaters then
''' radiant heaters), the curtains (one byte each), the light, the silo inventory and the speed.
''' FarmNet reads it on each main screen poll and hands VisionStructer to its vision file.
''' </summary>
Public Class Vision
    Inherits SolnoLio.cAC2000Table

    Public Class Vision_Struct
        Public fans(TOTAL_STIR_FAN - 1) As Byte
        Public heaters(TOTAL_HEATERS + TOTAL_RAD_HEATERS - 1) As Byte
        Public curtains(TOTAL_CURTAINS - 1) As Byte
        Public light As Byte
        Public silo_inventory As Single
        Public speed As Short
    End Class

    Private m_objVision As New Vision_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.Vision
    End Sub

    Public ReadOnly Property VisionStructer As Vision_Struct
        Get
            Return m_objVision
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer = 1
        For Each values As Byte() In {m_objVision.fans, m_objVision.heaters, m_objVision.curtains}
            For index As Integer = 0 To values.Length - 1
                Utilities.ElementConverter(conv_buf, values(index), data_direction, i, IsBigEndian)
            Next
        Next
        Utilities.ElementConverter(conv_buf, m_objVision.light, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objVision.silo_inventory, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objVision.speed, data_direction, i, IsBigEndian)
    End Sub

End Class

''' <summary>
''' The controller's communication settings table, of which FarmNet takes the defaults the tables
''' are built with: the sensor temperature limit (SensorsTemperatureLimits) and the min/max level
''' mode (MinMaxDefinition), one byte each.
''' </summary>
Public Class CommSetting
    Inherits SolnoLio.cAC2000Table

    Private m_byteSensorTemperatureLimit As Byte
    Private m_byteMinMax As Byte

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.CommSetting
    End Sub

    Public ReadOnly Property DefSensorTemperatureLimit As SensorsTemperatureLimits
        Get
            Return m_byteSensorTemperatureLimit
        End Get
    End Property

    Public ReadOnly Property DefMinMax As MinMaxDefinition
        Get
            Return m_byteMinMax
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer = 1
        Utilities.ElementConverter(conv_buf, m_byteSensorTemperatureLimit, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_byteMinMax, data_direction, i, IsBigEndian)
    End Sub

End Class
