''' <summary>
''' Base for the smart controller tables, holding configuration that the owner sets through
''' properties and that derived tables read. Calibration reads TemperatureSensor3Function to label
''' its third sensor, and SmartCurve reads SmartType to choose its command, both inside
''' InitializeTable, so those values must be set before that call. SmartCurve also stores the curve
''' byte it reads into m_enumSmartCurve, which the SmartCurve property exposes. Most properties
''' store and return the field unchanged; the two analog output properties copy items instead of
''' keeping the caller's collection.
''' </summary>
Public Class cSmartTable : Inherits SolnoLio.cEmptyTable

    ''' <summary>
    ''' Filled by SmartCurve.CopyData on a read and sent by it on a write.
    ''' </summary>
    Protected m_enumSmartCurve As enumSmartCurve
    Protected m_enumSmartType As DalnoMex.SmartType
    Protected m_enumOriginalSmartType As DalnoMex.SmartType
    Protected m_boolIsTriac As Boolean
    ''' <summary>
    ''' Calibration relabels grid row 2 as an outside temperature when this is
    ''' AsOutTemperatureSensor.
    ''' </summary>
    Protected m_enumTemperatureSensor3Function As TemperatureSensor3Function
    Protected m_strCalib_Sensor1 As String
    Protected m_strCalib_Sensor2 As String
    Protected m_strCalib_Sensor3 As String
    Protected m_strCalib_Sensor4 As String
    Protected m_intCalib_Sensor5 As Integer
    Protected m_enumAllowNatural As DalnoMex.YES_NO
    ''' <summary>
    ''' Created with the object and never replaced, because both analog output setters clear and
    ''' refill it; a reference taken from AnalogOutputsFunctions therefore stays current.
    ''' </summary>
    Protected m_listEnumAnalogOutputsFunctions As New List(Of Analog_Outputs)
    Protected m_enumEmptyHouse As DalnoMex.YES_NO
    Protected m_enumIsHumEnable As DalnoMex.YES_NO
    Protected m_enumMinimumVentilation As DalnoMex.YES_NO
    Protected m_enumNaturalVentilation As DalnoMex.YES_NO
    Protected m_enumTunnelVentilation As DalnoMex.YES_NO
    Protected m_enumVentMode As enumSmartVentMode

    Protected Const SPACE As String = " "
    Protected m_strTempOn, m_strTempOff, m_strFromDay, m_strToDay As String
    Protected m_strFromTime, m_strToTime As String
    Protected m_strDegree, m_strSec As String

    Protected m_objDeviceManager As DeviceManager.clsDeviceManager
    ''' <summary>
    ''' One relay count per smart type, kept sorted by type; each type can appear only once as a
    ''' key.
    ''' </summary>
    Protected m_listIntNOFRelayForType As New SortedList(Of DalnoMex.SmartType, Short)


    Protected m_enumTempUnit As DalnoMex.TempUnits
    Protected m_enumVarFanBy As DalnoMex.VAR_FAN_BY


    ''' <summary>
    ''' Unlike the analog output properties, the setter keeps the caller's list itself, so later
    ''' changes through either reference are shared.
    ''' </summary>
    Public Property NOFRelayForType() As SortedList(Of DalnoMex.SmartType, Short)
        Get
            Return m_listIntNOFRelayForType
        End Get
        Set(value As SortedList(Of DalnoMex.SmartType, Short))
            m_listIntNOFRelayForType = value
        End Set
    End Property
    Public Property DeviceManager() As DeviceManager.clsDeviceManager
        Get
            Return m_objDeviceManager
        End Get
        Set(value As DeviceManager.clsDeviceManager)
            m_objDeviceManager = value
        End Set
    End Property
    ''' <summary>
    ''' SmartCurve.InitializeTable reads this to pick the command ID.
    ''' </summary>
    Public Property SmartType() As DalnoMex.SmartType
        Get
            Return m_enumSmartType
        End Get
        Set(ByVal Value As DalnoMex.SmartType)
            m_enumSmartType = Value
        End Set
    End Property
    Public Property SmartTypeOriginal() As DalnoMex.SmartType
        Get
            Return m_enumOriginalSmartType
        End Get
        Set(ByVal Value As DalnoMex.SmartType)
            m_enumOriginalSmartType = Value
        End Set
    End Property
    Public Property SmartCurve() As enumSmartCurve
        Get
            Return m_enumSmartCurve
        End Get
        Set(ByVal Value As enumSmartCurve)
            m_enumSmartCurve = Value
        End Set
    End Property
    Public Property VentMode() As enumSmartVentMode
        Get
            Return m_enumVentMode
        End Get
        Set(ByVal value As enumSmartVentMode)
            m_enumVentMode = value
        End Set
    End Property
    Public Property TemperatureSensor3Function() As TemperatureSensor3Function
        Get
            Return m_enumTemperatureSensor3Function
        End Get
        Set(ByVal Value As TemperatureSensor3Function)
            m_enumTemperatureSensor3Function = Value
        End Set
    End Property
    Public Property AllowNatural() As DalnoMex.YES_NO
        Get
            Return m_enumAllowNatural
        End Get
        Set(ByVal Value As DalnoMex.YES_NO)
            m_enumAllowNatural = Value
        End Set
    End Property
    Public Property EmptyHouse() As DalnoMex.YES_NO
        Get
            Return m_enumEmptyHouse
        End Get
        Set(ByVal Value As DalnoMex.YES_NO)
            m_enumEmptyHouse = Value
        End Set
    End Property
    Public Property IsHumEnable() As DalnoMex.YES_NO
        Get
            Return m_enumIsHumEnable
        End Get
        Set(ByVal Value As DalnoMex.YES_NO)
            m_enumIsHumEnable = Value
        End Set
    End Property
    Public Property CalibSensor1() As String
        Get
            Return m_strCalib_Sensor1
        End Get
        Set(ByVal Value As String)
            m_strCalib_Sensor1 = Value
        End Set
    End Property
    Public Property CalibSensor2() As String
        Get
            Return m_strCalib_Sensor2
        End Get
        Set(ByVal Value As String)
            m_strCalib_Sensor2 = Value
        End Set
    End Property
    Public Property CalibSensor3() As String
        Get
            Return m_strCalib_Sensor3
        End Get
        Set(ByVal Value As String)
            m_strCalib_Sensor3 = Value
        End Set
    End Property
    Public Property CalibSensor4() As String
        Get
            Return m_strCalib_Sensor4
        End Get
        Set(ByVal Value As String)
            m_strCalib_Sensor4 = Value
        End Set
    End Property
    Public Property CalibSensor5() As Integer
        Get
            Return m_intCalib_Sensor5
        End Get
        Set(ByVal Value As Integer)
            m_intCalib_Sensor5 = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter builds a fresh Object array on each call, so changing the returned array leaves
    ''' the list alone. An empty list gives a zero-length array, because Dim ret(-1) allocates no
    ''' elements.
    ''' </summary>
    Public Property AnalogOutputs() As Object()
        Get
            Dim ret((m_listEnumAnalogOutputsFunctions.Count() - 1)) As Object
            Dim i As Integer
            For i = 0 To ret.Length - 1
                ret(i) = m_listEnumAnalogOutputsFunctions(i)
            Next
            Return ret
        End Get
        Set(ByVal value As Object())
            Dim i As Integer
            ' The list is emptied before value is read, so a Nothing array fails at value.Length
            ' with the list already cleared. Each item is converted to Analog_Outputs as it is
            ' added.
            m_listEnumAnalogOutputsFunctions.Clear()
            For i = 0 To value.Length - 1
                m_listEnumAnalogOutputsFunctions.Add(value(i))
            Next
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the live list, so a caller's Add or Remove changes this table's state
    ''' directly. A Nothing value fails at ToArray before Clear runs, which leaves the list
    ''' untouched.
    ''' </summary>
    Public Property AnalogOutputsFunctions() As List(Of Analog_Outputs)
        Get
            Return m_listEnumAnalogOutputsFunctions
        End Get
        Set(value As List(Of Analog_Outputs))
            ' The list is cleared and refilled, so its reference never changes. The items are
            ' copied before Clear runs, so assigning the getter's own list back keeps them.
            Dim items As Analog_Outputs() = value.ToArray
            m_listEnumAnalogOutputsFunctions.Clear()
            m_listEnumAnalogOutputsFunctions.AddRange(items)
        End Set
    End Property
    Public Property MinimumVentilation() As DalnoMex.YES_NO
        Get
            Return m_enumMinimumVentilation
        End Get
        Set(ByVal Value As DalnoMex.YES_NO)
            m_enumMinimumVentilation = Value
        End Set
    End Property
    Public Property NaturalVentilation() As DalnoMex.YES_NO
        Get
            Return m_enumNaturalVentilation
        End Get
        Set(ByVal Value As DalnoMex.YES_NO)
            m_enumNaturalVentilation = Value
        End Set
    End Property
    Public Property TunnelVentilation() As DalnoMex.YES_NO
        Get
            Return m_enumTunnelVentilation
        End Get
        Set(ByVal Value As DalnoMex.YES_NO)
            m_enumTunnelVentilation = Value
        End Set
    End Property
    ''' <summary>
    ''' A property with no access modifier is Public in a class.
    ''' </summary>
    Property IsTriac() As Boolean
        Get
            Return m_boolIsTriac
        End Get
        Set(ByVal Value As Boolean)
            m_boolIsTriac = Value
        End Set
    End Property
    Public Property VarFanBy() As DalnoMex.VAR_FAN_BY
        Get
            Return m_enumVarFanBy
        End Get
        Set(ByVal value As DalnoMex.VAR_FAN_BY)
            m_enumVarFanBy = value
        End Set
    End Property


    ''' <summary>
    ''' Only forwards to the base table. Derived tables call MyBase.InitializeTable first, so their
    ''' setup passes through here.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    ''' <summary>
    ''' Starts at 0 until the owner assigns it.
    ''' </summary>
    Property ControllerVersionMinor As Integer = 0

End Class
