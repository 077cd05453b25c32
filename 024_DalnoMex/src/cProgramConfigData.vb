' Holds one controller's program configuration in a single shared record and exposes it through
' pass-through properties. It also reports how many bytes that configuration takes for a given
' memory layout version. MemoryVersion, set through the constructor or the property, decides what
' DataSize and ControllerSetupTableSize return and whether SpeedUnit gives the stored unit or 255,
' so set it before reading those. Unit and ventilation settings live in a nested setup-table
' object that is created with the record. BroodinZone and SideVentSelection sit in separate fields
' outside it. The file also defines small data holders: display group info, temperature reminder
' texts, a controller date with a year counted from 2000, and a validation result that keeps a
' copy of a table with an error code and range.
Imports DalnoMex.EnumExtensions
Imports System.ComponentModel
Public Class cProgramConfigData


    ''' <summary>
    ''' Scratch value shared by DataSize and ControllerSetupTableSize. Each getter overwrites it
    ''' before returning, so it holds whichever size was computed last.
    ''' </summary>
    Private m_intDataSize As Int16
    ''' <summary>
    ''' Stored here rather than in m_stuctConfigData, so it is not part of the shared record.
    ''' </summary>
    Private m_enumSideVentSelection As SIDE_VENT
    Protected ConrollerMainVersion As TableVersion
    ''' <summary>
    ''' Layout version that DataSize, ControllerSetupTableSize and SpeedUnit branch on. It stays at
    ''' the enum's default value when the parameterless constructor is used.
    ''' </summary>
    Protected m_enumMemoryVersion As Memory_Version

    ''' <summary>
    ''' Although named like a structure this is a class, so m_stuctConfigData is one shared
    ''' reference. Nearly every public property of the outer class reads or writes a field here or
    ''' in its setup-table object.
    ''' </summary>
    Protected Class structConfigData
        Public m_objControllerSetupTableData As ControllerSetupTableData
        Public m_enumVentMode As VentMode
        Public m_boolFeedCycleInCycle As Boolean

        Public m_enumCurveSelector As CurveSelector
        Public m_enumCurveSelectorBre As CurveSelectorBre


        Public m_enumScaleMode As ScaleMode
        Public m_enumScaleModeBro As ScaleModeBro
        Public m_enumFeedByQuantity As Byte
        Public m_enumLevelControl As LevelControl


        Public m_intThermostatTemperature As Int16

        'Vent Zone Config
        Public m_enumZoneInletOpMode As ZoneInletOperationMode

        Public m_enumEmptyHouse As YES_NO
        Public m_intZeroPressure As Single

        Public m_intReminder As Single


        Public m_intExtensionFirstCardNumber As Byte
        Public m_intFirstTunnelLevel As Byte
        Public m_intFeedByQuantity As Byte
        ''' <summary>
        ''' Created empty along with the record. FansCapacity can replace it, and
        ''' FanCapacityRecordSize needs it to hold at least one entry.
        ''' </summary>
        Public m_listObjFanCapacity As New List(Of ControllerFanAirCapacityData)
        Public m_enumByWeightCurvePoint As CurvePoint

        Public m_enumWinSpeedUnit As SpeedUnits
        Public m_enumHeatMode As VarHeatMode
        Public m_enumHeatCycle As YES_NO
        Public m_intExtDev As Byte
        Public m_sngWODReduce As Single
        Public m_initBirds As Single

        Public m_intSwitchChangeFlag As Byte
        Public m_intTempReminderFlag As Byte
        Public m_enumFeedScaleFlag As Boolean
        Public m_enumFeedArea As YES_NO
        Public m_enumEnableChill As YES_NO
        Public m_enumAdvanceFeed As Boolean

        ''' <summary>
        ''' Creating the setup-table object here lets TemperatureUnit, PressureUnit and the other
        ''' unit properties work on a fresh instance without dereferencing Nothing.
        ''' </summary>
        Public Sub New()
            m_objControllerSetupTableData = New ControllerSetupTableData
        End Sub
    End Class

    Protected m_stuctConfigData As New structConfigData

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets the layout version at construction so the size properties and SpeedUnit answer for that
    ''' version from the start.
    ''' </summary>
    Public Sub New(ByVal memory_version As Memory_Version)
        Me.MemoryVersion = memory_version
    End Sub

    ''' <summary>
    ''' The settings whose measured size is the base that ControllerSetupTableSize starts from; the
    ''' outer class reaches them through its unit, zone, ventilation and history properties.
    ''' </summary>
    Public Class ControllerSetupTableData

        Public m_enumTemperatureUnit As TempUnits
        Public m_enumPressureUnit As PressureUnits 'Inch water 8 bit
        Public m_intGrowingZone As Byte 'We know that byte can store entire table
        Public m_enumMinimumVentilation As YES_NO
        Public m_enumNaturalVentilation As YES_NO
        Public m_enumTunnelVentilation As YES_NO
        Public m_enumHistoryResolution As CONTROLLER_HISTORY_RESULOTION
        Public m_enumLengthUnit As LengthUnits
        Public m_enumCapcityUnit As CapcityUnits
        Public m_enumWeightUnit As WeightUnits
    End Class

    Public ReadOnly Property FanCapacityRecordSize As Int16
        Get
            ' Only the first entry is measured, so an empty list throws
            ' ArgumentOutOfRangeException, and every entry is taken to have that same size.
            Return Len(Me.m_stuctConfigData.m_listObjFanCapacity(0))
        End Get
    End Property

    'Get the part in total Controller Config Data that relates to Tablemate Config Data
    Public ReadOnly Property ControllerSetupTableSize As Int16
        Get
            ' The base is the setup-table object's size, and the Select then adds the per-version
            ' extra fields. Example: VER12 gives that base plus the size of the ExtDev byte, while
            ' VER5 gives the base alone.
            m_intDataSize = Utilities.sizeof(m_stuctConfigData.m_objControllerSetupTableData)

            Select Case Me.MemoryVersion

                ' The += 0 arms leave the base unchanged for these versions.
                Case Memory_Version.VER1 To Memory_Version.VER4
                    m_intDataSize += 0

                Case Memory_Version.VER5
                    m_intDataSize += 0

                Case Memory_Version.VER6
                    ' VER6 and VER8 to VER10 append the wind speed unit; VER7, between them, does
                    ' not.
                    m_intDataSize += Utilities.sizeof(m_stuctConfigData.m_enumWinSpeedUnit)

                Case Memory_Version.VER7
                    m_intDataSize += 0

                Case Memory_Version.VER8 To Memory_Version.VER10
                    m_intDataSize += Utilities.sizeof(m_stuctConfigData.m_enumWinSpeedUnit)

                Case Memory_Version.VER11 To Memory_Version.VER14
                    m_intDataSize += Utilities.sizeof(m_stuctConfigData.m_intExtDev)

                Case Memory_Version.VER15 To Memory_Version.VER19
                    m_intDataSize += Utilities.sizeof(m_stuctConfigData.m_intExtDev)

                ' Versions after VER19, and any value outside the ranges above, carry both the
                ' external device byte and the feed area field.
                Case Else
                    m_intDataSize += Utilities.sizeof(m_stuctConfigData.m_intExtDev) + Utilities.sizeof(m_stuctConfigData.m_enumFeedArea)

            End Select

            Return m_intDataSize
        End Get
    End Property

    Public ReadOnly Property DataSize As Int16
        Get



            ' Every Case below replaces this measured value with a constant, so the result depends
            ' only on MemoryVersion.
            m_intDataSize = Utilities.sizeof(m_stuctConfigData)

            ' Example: VER16 falls in VER15 To VER17 and returns 39, and VER18 returns 40. Any
            ' value not listed in a Case, including versions after VER21, reaches Case Else and
            ' returns 43.
            Select Case Me.MemoryVersion

                Case Memory_Version.VER1 To Memory_Version.VER4

                    m_intDataSize = 31

                Case Memory_Version.VER5

                    m_intDataSize = 32

                Case Memory_Version.VER6

                    m_intDataSize = 33

                Case Memory_Version.VER7

                    m_intDataSize = 32

                Case Memory_Version.VER8 To Memory_Version.VER10

                    m_intDataSize = 33

                Case Memory_Version.VER11 To Memory_Version.VER14

                    m_intDataSize = 39

                Case Memory_Version.VER15 To Memory_Version.VER17

                    m_intDataSize = 39

                Case Memory_Version.VER18, Memory_Version.VER19
                    m_intDataSize = 40

                Case Memory_Version.VER20 To Memory_Version.VER21
                    m_intDataSize = 42

                Case Else
                    m_intDataSize = 43

            End Select

            Return m_intDataSize
        End Get
    End Property


    Public Property SideVentSelection As SIDE_VENT
        Get
            Return m_enumSideVentSelection
        End Get
        Set(ByVal value As SIDE_VENT)
            m_enumSideVentSelection = value
        End Set
    End Property


    Public Property TemperatureUnit As TempUnits
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumTemperatureUnit
        End Get
        Set(ByVal value As TempUnits)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumTemperatureUnit = value
        End Set
    End Property


    Public Property PressureUnit As PressureUnits
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumPressureUnit
        End Get
        Set(ByVal value As PressureUnits)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumPressureUnit = value
        End Set
    End Property

    Public Property WeightUnit As WeightUnits
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumWeightUnit
        End Get
        Set(ByVal value As WeightUnits)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumWeightUnit = value
        End Set
    End Property
    Public Property CapacityUnit As CapcityUnits
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumCapcityUnit
        End Get
        Set(ByVal value As CapcityUnits)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumCapcityUnit = value
        End Set
    End Property
    Public Property LengthUnit As LengthUnits
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumLengthUnit
        End Get
        Set(ByVal value As LengthUnits)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumLengthUnit = value
        End Set
    End Property

    Public Property GrowingZone As Byte
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_intGrowingZone
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_objControllerSetupTableData.m_intGrowingZone = value
        End Set
    End Property
    Public Property TunnelVentilation As YES_NO
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumTunnelVentilation
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumTunnelVentilation = value
        End Set
    End Property
    ''' <summary>
    ''' FeedArea counts toward ControllerSetupTableSize only for versions after VER19.
    ''' </summary>
    Public Property FeedArea As YES_NO
        Get
            Return m_stuctConfigData.m_enumFeedArea
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_enumFeedArea = value
        End Set
    End Property
    Public Property EnableChill As YES_NO
        Get
            Return m_stuctConfigData.m_enumEnableChill
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_enumEnableChill = value
        End Set
    End Property

    Public Property AdvanceFeed As Boolean
        Get
            Return m_stuctConfigData.m_enumAdvanceFeed
        End Get
        Set(ByVal value As Boolean)
            m_stuctConfigData.m_enumAdvanceFeed = value
        End Set
    End Property

    Public Property NaturalVentilation As YES_NO
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumNaturalVentilation
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumNaturalVentilation = value
        End Set
    End Property

    Public Property MinimumVentilation As YES_NO
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumMinimumVentilation
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumMinimumVentilation = value
        End Set
    End Property

    Public Property EmptyHouseMode As YES_NO
        Get
            Return m_stuctConfigData.m_enumEmptyHouse
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_enumEmptyHouse = value
        End Set
    End Property


    Public Property ZeroPressure As Single
        Get
            Return m_stuctConfigData.m_intZeroPressure
        End Get
        Set(ByVal value As Single)
            m_stuctConfigData.m_intZeroPressure = value
        End Set
    End Property

    Public Property Reminder As Single
        Get
            Return m_stuctConfigData.m_intReminder
        End Get
        Set(ByVal value As Single)
            m_stuctConfigData.m_intReminder = value
        End Set
    End Property


    Public Property WodReduce As Single
        Get
            Return m_stuctConfigData.m_sngWODReduce
        End Get
        Set(ByVal value As Single)
            m_stuctConfigData.m_sngWODReduce = value
        End Set
    End Property

    Public Property ThermostatTemperature As Int16
        Get
            Return m_stuctConfigData.m_intThermostatTemperature
        End Get
        Set(ByVal value As Int16)
            m_stuctConfigData.m_intThermostatTemperature = value
        End Set
    End Property


    Public Property VentMode As VentMode
        Get
            Return m_stuctConfigData.m_enumVentMode
        End Get
        Set(ByVal value As VentMode)
            m_stuctConfigData.m_enumVentMode = value
        End Set
    End Property

    Public Property FeedCycleInCycle As Boolean
        Get
            Return m_stuctConfigData.m_boolFeedCycleInCycle
        End Get
        Set(ByVal value As Boolean)
            m_stuctConfigData.m_boolFeedCycleInCycle = value
        End Set
    End Property

    Public Property CurveSelector As CurveSelector
        Get
            Return m_stuctConfigData.m_enumCurveSelector
        End Get
        Set(ByVal value As CurveSelector)
            m_stuctConfigData.m_enumCurveSelector = value
        End Set
    End Property


    Public Property CurveSelectorBre As CurveSelectorBre
        Get
            Return m_stuctConfigData.m_enumCurveSelectorBre
        End Get
        Set(ByVal value As CurveSelectorBre)
            m_stuctConfigData.m_enumCurveSelectorBre = value
        End Set
    End Property

    Public Property ScaleMode As ScaleMode
        Get
            Return m_stuctConfigData.m_enumScaleMode
        End Get
        Set(ByVal value As ScaleMode)
            m_stuctConfigData.m_enumScaleMode = value
        End Set
    End Property


    Public Property ScaleModeBro As ScaleModeBro
        Get
            Return m_stuctConfigData.m_enumScaleModeBro
        End Get
        Set(ByVal value As ScaleModeBro)
            m_stuctConfigData.m_enumScaleModeBro = value
        End Set
    End Property

    Public Property CurvePoint As CurvePoint
        Get
            Return m_stuctConfigData.m_enumByWeightCurvePoint
        End Get
        Set(ByVal value As CurvePoint)
            m_stuctConfigData.m_enumByWeightCurvePoint = value
        End Set
    End Property

    Public Property HeatCycle As YES_NO
        Get
            Return m_stuctConfigData.m_enumHeatCycle
        End Get
        Set(ByVal value As YES_NO)
            m_stuctConfigData.m_enumHeatCycle = value
        End Set
    End Property

    Public Property HeatMode As VarHeatMode
        Get
            Return m_stuctConfigData.m_enumHeatMode
        End Get
        Set(ByVal value As VarHeatMode)
            m_stuctConfigData.m_enumHeatMode = value
        End Set
    End Property


    ''' <summary>
    ''' ExternalDevice counts toward ControllerSetupTableSize from VER11 onward.
    ''' </summary>
    Public Property ExternalDevice As Byte
        Get
            Return m_stuctConfigData.m_intExtDev
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_intExtDev = value
        End Set
    End Property

    Public Property SpeedUnit As SpeedUnits
        Get
            Select Case MemoryVersion
                ' The getter returns 255 for NONE through VER5 whatever was stored. The setter
                ' always stores, so a unit set under an old version shows up if MemoryVersion is
                ' raised later.
                Case Memory_Version.NONE To Memory_Version.VER5 'Units are 1 byte smaller in prior vers
                    Return 255

                Case Else
                    Return m_stuctConfigData.m_enumWinSpeedUnit
            End Select
        End Get
        Set(ByVal value As SpeedUnits)
            m_stuctConfigData.m_enumWinSpeedUnit = value
        End Set
    End Property

    Public Property LevelControl As LevelControl
        Get
            Return m_stuctConfigData.m_enumLevelControl
        End Get
        Set(ByVal value As LevelControl)
            m_stuctConfigData.m_enumLevelControl = value
        End Set
    End Property


    Public Property ZoneInletOpMode As ZoneInletOperationMode
        Get
            Return m_stuctConfigData.m_enumZoneInletOpMode
        End Get
        Set(ByVal value As ZoneInletOperationMode)
            m_stuctConfigData.m_enumZoneInletOpMode = value
        End Set
    End Property

    Public Property ExtensionFirstCardNumber As Byte
        Get
            Return m_stuctConfigData.m_intExtensionFirstCardNumber
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_intExtensionFirstCardNumber = value
        End Set
    End Property

    Public Property HistoryResolution As CONTROLLER_HISTORY_RESULOTION
        Get
            Return m_stuctConfigData.m_objControllerSetupTableData.m_enumHistoryResolution
        End Get
        Set(ByVal value As CONTROLLER_HISTORY_RESULOTION)
            m_stuctConfigData.m_objControllerSetupTableData.m_enumHistoryResolution = value
        End Set
    End Property

    Public Property FirstTunnelLevel As Byte
        Get
            Return m_stuctConfigData.m_intFirstTunnelLevel
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_intFirstTunnelLevel = value
        End Set
    End Property

    Public Property FeedByQuantity As Byte
        Get
            Return m_stuctConfigData.m_intFeedByQuantity
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_intFeedByQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the list reference itself, so callers that change the returned list
    ''' change this object's data.
    ''' </summary>
    Public Property FansCapacity As List(Of ControllerFanAirCapacityData)
        Get
            Return m_stuctConfigData.m_listObjFanCapacity
        End Get
        Set(ByVal value As List(Of ControllerFanAirCapacityData))
            ' Replaces the whole list. Setting Nothing makes FanCapacity and FanCapacityRecordSize
            ' throw.
            m_stuctConfigData.m_listObjFanCapacity = value
        End Set
    End Property


    'This Property is used to search for specific fan controller's ID in the fan capacity list
    Default Public ReadOnly Property FanCapacity(ByVal FanID As Integer) As Single
        Get
            ' Searches the list twice and returns the AirCapacity of the first entry whose
            ' DeviceID equals FanID, or 0 when none match. Because this is the Default property,
            ' cfg(3) reads the capacity of the entry with DeviceID 3.
            If IsNothing(m_stuctConfigData.m_listObjFanCapacity.FirstOrDefault(Function(x) x.DeviceID = FanID)) = True Then Return 0 Else Return m_stuctConfigData.m_listObjFanCapacity.FirstOrDefault(Function(x) x.DeviceID = FanID).AirCapacity

        End Get
    End Property


    Public Property initBirds As Single
        Get
            Return m_stuctConfigData.m_initBirds
        End Get
        Set(ByVal value As Single)
            m_stuctConfigData.m_initBirds = value
        End Set
    End Property

    Public Property SwitchChangeFlag As Byte
        Get
            Return m_stuctConfigData.m_intSwitchChangeFlag
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_intSwitchChangeFlag = value
        End Set
    End Property

    Public Property TempReminderFlag As Byte
        Get
            Return m_stuctConfigData.m_intTempReminderFlag
        End Get
        Set(ByVal value As Byte)
            m_stuctConfigData.m_intTempReminderFlag = value
        End Set
    End Property
    ''' <summary>
    ''' Kept in m_intBroodinZone outside the shared record, like SideVentSelection.
    ''' </summary>
    Public Property BroodinZone As Byte
        Get
            Return m_intBroodinZone
        End Get
        Set(ByVal value As Byte)
            m_intBroodinZone = value
        End Set
    End Property
    Protected m_intBroodinZone As Byte
    Public Property FeedScaleFlag As Boolean
        Get
            Return m_stuctConfigData.m_enumFeedScaleFlag
        End Get
        Set(ByVal value As Boolean)
            m_stuctConfigData.m_enumFeedScaleFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this later changes what DataSize, ControllerSetupTableSize and SpeedUnit return
    ''' without touching any stored value.
    ''' </summary>
    Public Property MemoryVersion As Memory_Version
        Get
            Return m_enumMemoryVersion
        End Get
        Set(ByVal value As Memory_Version)
            m_enumMemoryVersion = value
        End Set
    End Property



End Class

''' <summary>
''' Plain holder for a device group: a key, a list of names, an ID, a device limit and a list of
''' numbers. Both lists start empty and the key starts as Nothing.
''' </summary>
Public Class GroupDataForDisplay
    Public GroupKeyName As String
    Public GroupLangaugeNames As New List(Of String)
    Public GroupID As Byte
    Public GroupMaxDevices As Int16
    Public GroupAvialableNumbersForConnect As New List(Of Int16)
End Class

''' <summary>
''' Message texts paired with the values they describe. The temperatures are kept as strings and the
''' day as an Integer.
''' </summary>
Public Class clsTempReminderStatus
    Public TempReminderMsg As String
    Public ReferenceTemperatureMsg As String
    Public PreviousTemperatureMsg As String
    Public ReminderDayMsg As String

    Public ReferenceTemperature As String
    Public PreviousTemperature As String
    Public ReminderDay As Integer

End Class


''' <summary>
''' Following the gather from TableMate program, this structure are used by
''' 1138 program configuration
''' </summary>
Public Structure ControllerDate
    ''' <summary>
    ''' Neither the constructor nor Init sets Day_Of_Week, and IsEmpty does not check it.
    ''' </summary>
    Public Day As Byte
    Public Month As Byte
    Public Year As Byte
    Public Day_Of_Week As Byte

    ''' <summary>
    ''' Day_Of_Week stays 0 after this constructor.
    ''' </summary>
    Public Sub New(ByVal day As Byte, month As Byte, year As Byte)
        Me.Day = day
        Me.Month = month
        Me.Year = year
    End Sub

    ''' <summary>
    ''' Returns True when any of Day, Month or Year is 0. For example, (5, 0, 24) is empty, while
    ''' (5, 3, 24) is not.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        If Me.Day > 0 And Me.Month > 0 And Me.Year > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub Init()
        Me.Day = Now.Day
        Me.Month = Now.Month
        ' The year is stored as an offset from 2000 (year minus 2000) so it fits the Byte field.
        Me.Year = Now.Year - 2000
    End Sub
End Structure

Public Class CheckValidationResult

    ''' <summary>
    ''' Filled by Reset with a copy of the caller's table, so edits here do not reach the original.
    ''' </summary>
    Public CheckValidationChanges As DataTable
    Public ErrorMsg As String
    Public ErrorCode As CheckValidErrorCodes
    ''' <summary>
    ''' MinValue and MaxValue are declared without a type, so they are Object and hold whatever
    ''' SetError or Reset gives them.
    ''' </summary>
    Public MinValue
    Public MaxValue

    ''' <summary>
    ''' Call before each validation pass. It copies the table and clears the state to EC_NoError, an
    ''' empty message and a 0 to 0 range.
    ''' </summary>
    Public Sub Reset(DataTable As DataTable)
        CheckValidationChanges = DataTable.Copy()
        ErrorCode = CheckValidErrorCodes.EC_NoError
        ErrorMsg = ""
        MinValue = 0
        MaxValue = 0
    End Sub

    ''' <summary>
    ''' ErrorMsg receives a language key, not display text. By default the error is EC_NotInRange
    ''' with the generic check-message key, plus the allowed range.
    ''' </summary>
    Public Sub SetError(_MinValue As Object, _MaxValue As Object, Optional _ErrorCode As CheckValidErrorCodes = CheckValidErrorCodes.EC_NotInRange, Optional _ErrorMsgKey As String = "LangKey_CheckValidMsg")
        Me.ErrorCode = _ErrorCode
        Me.ErrorMsg = _ErrorMsgKey
        Me.MinValue = _MinValue
        Me.MaxValue = _MaxValue
    End Sub
End Class
