Imports DalnoMex

''' <summary>
''' Base of the AC2000 (broiler and breeder) tables. The AC2000 preference set fills the
''' controller's type, version, levels and modes by name (see cTable.SetPreferencesValues), and the
''' tables read them to pick their layout and unit conversions. The grid and copy members default
''' to cEmptyTable's empty ones, for the status tables that show or send nothing.
''' </summary>
Public MustInherit Class cAC2000Table
    Inherits cEmptyTable

    Protected m_intControllerType As Short
    Protected m_intControllerVersionMajor As Integer
    Protected m_intControllerVersionMinor As Integer
    Protected m_intControllerVersionRevision As Integer
    Protected m_intSensorTemperatureLimit As Integer
    Protected m_intMinMaxMode As Integer
    Protected m_enumACType As AC2000Type
    Protected m_intVentLevel As Integer
    Protected m_intTunnelLevel As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property ControllerType As Short
        Get
            Return m_intControllerType
        End Get
        Set(value As Short)
            m_intControllerType = value
        End Set
    End Property

    Public Property ControllerVersionMajor As Integer
        Get
            Return m_intControllerVersionMajor
        End Get
        Set(value As Integer)
            m_intControllerVersionMajor = value
        End Set
    End Property

    Public Property ControllerVersionMinor As Integer
        Get
            Return m_intControllerVersionMinor
        End Get
        Set(value As Integer)
            m_intControllerVersionMinor = value
        End Set
    End Property

    Public Property ControllerVersionRevision As Integer
        Get
            Return m_intControllerVersionRevision
        End Get
        Set(value As Integer)
            m_intControllerVersionRevision = value
        End Set
    End Property

    Public Property SensorTemperatureLimit As Integer
        Get
            Return m_intSensorTemperatureLimit
        End Get
        Set(value As Integer)
            m_intSensorTemperatureLimit = value
        End Set
    End Property

    Public Property MinMaxMode As Integer
        Get
            Return m_intMinMaxMode
        End Get
        Set(value As Integer)
            m_intMinMaxMode = value
        End Set
    End Property

    Public Property ACType As AC2000Type
        Get
            Return m_enumACType
        End Get
        Set(value As AC2000Type)
            m_enumACType = value
        End Set
    End Property

    Public Property VentLevel As Integer
        Get
            Return m_intVentLevel
        End Get
        Set(value As Integer)
            m_intVentLevel = value
        End Set
    End Property

    Public Property TunnelLevel As Integer
        Get
            Return m_intTunnelLevel
        End Get
        Set(value As Integer)
            m_intTunnelLevel = value
        End Set
    End Property

End Class
