' Moves fixed binary table layouts between the inherited conversion buffer conv_buf and typed
' fields, and defines the settings holder handed to tables. cEmptyTable gives empty overrides, so
' subclasses override only the steps they need. cSignature reads three UInt32 values in CopyData
' and runs each through ConvertSignatureValueToString, which fills parallel string and number
' lists indexed by SignatureType. TempReminder and TempReminderNew map small structures onto
' conv_buf in field order. TablesPreferencesInitiator carries units, settings, lists and
' callbacks; its list setters copy what they are given, and Dispose clears them.
Imports System.Data
Imports DalnoMex.Utilities
Imports DalnoMex.Commands
Imports DalnoMex
Imports DalnoMex.StringLib
Imports DalnoMex.Language
Imports DalnoMex.PreferencesGroup
Imports DalnoMex.MulOrDiv
Imports DalnoMex.LogAndTraceAndDebug
Imports DalnoMex.LogAndTraceAndDebug.FileMessages
Imports DalnoMex.SignatureUtils
''' <summary>
''' Every override here has an empty body, so a derived table only overrides the steps it needs;
''' anything not overridden does nothing.
''' </summary>
Public Class cEmptyTable
    Inherits cTable

    Public Overrides Sub CopyData(data_direction As DataDirection)

    End Sub

    ''' <summary>
    ''' There is no Return statement, so in Visual Basic this yields the Boolean default, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function


    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub
End Class
Public Class cSignature
    Inherits cEmptyTable
    ''' <summary>
    ''' Gets one entry for every value converted: "EMPTY" for zero, otherwise the trimmed date-time
    ''' text, in the order the values were read.
    ''' </summary>
    Protected m_listStrSignature As New List(Of String)
    ''' <summary>
    ''' Only non-zero values are added here, while the string list gets an entry for every value, so
    ''' the two lists have the same length only when no value read was zero.
    ''' </summary>
    Protected m_listIntSignature As New List(Of UInt32)
    ''' <summary>
    ''' Shared by CopyData, which reads each value into it, and ConvertSignatureValueToString, which
    ''' converts whatever it holds at that moment.
    ''' </summary>
    Protected m_intSignatureValue As UInt32
    ''' <summary>
    ''' Reset to 1 at the start of CopyData and passed to each of its three ElementConverterA calls
    ''' in turn.
    ''' </summary>
    Protected m_intIndex As Integer
    ''' <summary>
    ''' Holds the last converted text; ConvertSignatureValueToString returns it even for a zero
    ''' value, so a zero read returns the previous signature's text (or "EMPTY" before any
    ''' conversion).
    ''' </summary>
    Private m_strSignature As String = "EMPTY"
    ''' <summary>
    ''' Find and replace pairs applied by TrimDateTime: ':' and '\' are removed and spaces become
    ''' '_', so "a\b c:d" becomes "ab_cd".
    ''' </summary>
    Protected m_strArrayDateTimeCharReplacment(,) As String = {{":", ""}, {"\", ""}, {" ", "_"}}

    ''' <summary>
    ''' The size set here must stay in step with the number and width of the reads in CopyData.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 4
        m_intTotalTableDataSize = 12
        m_enumTableVersion = TableVersion.Platinum
    End Sub

    ''' <summary>
    ''' Returns "EMPTY" while no signature has been stored; otherwise it indexes the list by the
    ''' enum's numeric value, which must be below the list's count or List raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property GetSignature(RequestedSignature As SignatureType) As String
        Get
            If m_listStrSignature.Count = 0 Then
                Return "EMPTY"
            Else
                Return m_listStrSignature(RequestedSignature)
            End If
        End Get

    End Property
    ''' <summary>
    ''' Passed to WriteLoggerFile in ConvertSignatureValueToString.
    ''' </summary>
    Protected m_boolLog As Boolean = False
    Public Property Log As Boolean
        Get
            Return m_boolLog
        End Get
        Set(value As Boolean)
            m_boolLog = value
        End Set
    End Property
    ''' <summary>
    ''' Numeric counterpart of GetSignature: returns 0 while the list is empty and otherwise indexes
    ''' by the enum value, with the same range rule.
    ''' </summary>
    Public ReadOnly Property GetSignatureNumberPresentation(RequestedSignature As SignatureType) As UInt32
        Get
            If m_listIntSignature.Count = 0 Then
                Return 0
            Else
                Return m_listIntSignature(RequestedSignature)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads three UInt32 signatures back to back; 12 bytes of table data is 3 × 4. The lists
    ''' are cleared first, so each call holds only the three entries it has just read.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Restarting at position 1 and clearing both lists means repeated calls do not grow the
        ' lists past the entries read in this call.
        m_intIndex = 1
        m_listStrSignature.Clear()
        m_listIntSignature.Clear()

        ' Each read overwrites the shared value field, and the conversion call right after appends
        ' it, so list positions follow the read order in the buffer.
        Utilities.ElementConverterA(conv_buf, m_intSignatureValue, data_direction, m_intIndex)
        ConvertSignatureValueToString()

        Utilities.ElementConverterA(conv_buf, m_intSignatureValue, data_direction, m_intIndex)
        ConvertSignatureValueToString()

        Utilities.ElementConverterA(conv_buf, m_intSignatureValue, data_direction, m_intIndex)
        ConvertSignatureValueToString()


    End Sub


    ''' <summary>
    ''' With the default All it appends, as CopyData needs; with a specific type it overwrites that
    ''' position, so the list must already hold it, for example after ResetSignatures or CopyData. A
    ''' zero value adds "EMPTY" and skips the conversion, log and number list.
    ''' </summary>
    Public Function ConvertSignatureValueToString(Optional RequestedSignatureType As SignatureType = SignatureType.All, Optional RequestedSignatureValue As UInt32 = 0) As String
        ' A requested value of 0 cannot be forced: it leaves the field as is, and the current
        ' field value is converted instead.
        If RequestedSignatureValue > 0 Then
            m_intSignatureValue = RequestedSignatureValue
        End If
        If m_intSignatureValue = 0 Then
            m_listStrSignature.Add("EMPTY")
        Else
            ' The UInt32 is widened to Long for FromDosTimeFormatToTime; the raw and converted
            ' forms are then logged together.
            m_strSignature = FromDosTimeFormatToTime(CLng(m_intSignatureValue), Date_Part.DateAndTime)
            WriteLoggerFile("cSignature", "ConvertSignatureValueToString", m_intControllerID, 0, "[S I G N A T U R E   R E A D: " & m_intSignatureValue.ToString & "]," & "[S I G N A T U R E   C O N V E R T E D: " & m_strSignature & "]", , m_boolLog, False)
            m_listIntSignature.Add(m_intSignatureValue)
            ' Trimming happens after logging, so the log shows the untrimmed text while the list
            ' gets the trimmed one.
            TrimDateTime()
            If Not (RequestedSignatureType = SignatureType.All) Then
                m_listStrSignature(RequestedSignatureType) = m_strSignature
            Else
                m_listStrSignature.Add(m_strSignature)
            End If
        End If
        Return m_strSignature
    End Function

    ''' <summary>
    ''' Three empty slots let indexed replacement in ConvertSignatureValueToString work without a
    ''' prior CopyData. The number list is left untouched, and GetSignature now returns "" rather
    ''' than "EMPTY" because the count is no longer zero.
    ''' </summary>
    Public Sub ResetSignatures()
        m_listStrSignature.Clear()
        m_listStrSignature.AddRange({"", "", ""})
    End Sub

    Private Sub TrimDateTime()

        ' The bound 2 matches the three rows of the replacement table; adding a row needs this
        ' bound raised too.
        For i As Integer = 0 To 2
            m_strSignature = m_strSignature.Replace(m_strArrayDateTimeCharReplacment(i, 0), m_strArrayDateTimeCharReplacment(i, 1))
        Next
    End Sub


End Class
''' <summary>
''' Two Short fields, Day then temp, moved to and from conv_buf in that order.
''' </summary>
Public Class TempReminder
    Inherits cPlatinumTable

    Public Structure TempReminder_Struct
        Dim Day As Short
        Dim temp As Short
    End Structure
    Private temp_reminder As TempReminder_Struct

    Public Property Day As Short
        Get
            Return temp_reminder.Day
        End Get
        Set(value As Short)
            temp_reminder.Day = value
        End Set
    End Property
    Public Property Temp As Short
        Get
            Return temp_reminder.temp
        End Get
        Set(value As Short)
            temp_reminder.temp = value
        End Set
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Sized after the base call so it uses the table size as it stands then; ReDim(n) makes n
        ' + 1 elements, so with a start index of 1, a size of 4 gives positions 1 to 4 for data.
        ReDim conv_buf(m_intTotalTableDataSize)
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Data starts at position 1 of conv_buf, as in cSignature.CopyData.
        Dim index As Integer = 1

        ElementConverterA(conv_buf, temp_reminder.Day, data_direction, index)
        ElementConverterA(conv_buf, temp_reminder.temp, data_direction, index)

    End Sub
End Class

''' <summary>
''' Layout in the buffer is PrevTarget and CurrentTarget as Single, then Day as Short; the order
''' comes from CopyData, not from the structure or property order.
''' </summary>
Public Class TempReminderNew
    Inherits cPlatinumTable

    Public Structure TempReminder_Struct

        Dim m_intPrevTarget As Single
        Dim m_intCurrentTarget As Single
        Dim m_intDay As Short

    End Structure
    Private temp_reminder As TempReminder_Struct

    Public Sub New()
        ' Only the command ID is set here; the buffer size comes from InitializeTable.
        m_intTableCommandID = 265
    End Sub
    Public Property Day As Short
        Get
            Return temp_reminder.m_intDay
        End Get
        Set(value As Short)
            temp_reminder.m_intDay = value
        End Set
    End Property
    Public Property PrevTarget As Single
        Get
            Return temp_reminder.m_intPrevTarget
        End Get
        Set(value As Single)
            temp_reminder.m_intPrevTarget = value
        End Set
    End Property
    Public Property CurrentTarget As Single
        Get
            Return temp_reminder.m_intCurrentTarget
        End Get
        Set(value As Single)
            temp_reminder.m_intCurrentTarget = value
        End Set
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ReDim conv_buf(m_intTotalTableDataSize)
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim index As Integer = 1

        ' The call order fixes the byte layout, so reordering these lines changes which bytes each
        ' field reads and writes.
        ElementConverterA(conv_buf, temp_reminder.m_intPrevTarget, data_direction, index)
        ElementConverterA(conv_buf, temp_reminder.m_intCurrentTarget, data_direction, index)
        ElementConverterA(conv_buf, temp_reminder.m_intDay, data_direction, index)

    End Sub
End Class
Public Class TablesSignatures
    Inherits cEmptyTable
    ''' <summary>
    ''' Sized in the constructor from m_intTotalTableDataSize as it stands once the base
    ''' constructors have run.
    ''' </summary>
    Protected m_Signatures() As Byte
    Sub New()
        ReDim m_Signatures(m_intTotalTableDataSize)
    End Sub
    ''' <summary>
    ''' Returns the array itself, not a copy, so callers that write to it change the table's bytes.
    ''' </summary>
    Public ReadOnly Property Data As Byte()
        Get
            Return m_Signatures
        End Get
    End Property
End Class

''' <summary>
''' Holds everything tables need at setup. The parameterless constructor leaves the lists Nothing,
''' so their getters return Nothing; the other constructor creates empty related-tables,
''' relays-layout and relay-status lists.
''' </summary>
Public Class TablesPreferencesInitiator : Implements IDisposable
    Public Sub New()

    End Sub
    Public Sub New(_objCommincationMessageAssembly As Object)
        CommunicationMessageAssembly = _objCommincationMessageAssembly
        m_listRelatedTables = New List(Of Object)
        m_listRelaysLayout = New List(Of Object)
        m_listRelayStatus = New List(Of RelayStatus)
    End Sub
    Public ControllerID As Integer
    Public AlarmLangCollection As Object

    Private m_listAnalogOutputs As List(Of Object)
    ''' <summary>
    ''' The getter builds a new array on each call; the setter ignores Nothing, keeping the previous
    ''' list, and otherwise replaces it with a copy of the given elements.
    ''' </summary>
    Public Property AnalogOutputs As Object()
        Get
            If Not IsNothing(m_listAnalogOutputs) Then
                Return m_listAnalogOutputs.ToArray
            Else
                Return Nothing
            End If

        End Get
        Set(value As Object())
            If Not IsNothing(value) Then
                m_listAnalogOutputs = New List(Of Object)
                m_listAnalogOutputs.AddRange(value)
            End If
        End Set
    End Property
    Public CapacityUnit As Object

    Public CommunicationMessageAssembly As Object
    Public CurrentUserPassword As Object

    Public DeviceManager As Object
    Private m_listEmergencyCardSlotLocation As List(Of Integer)
    ''' <summary>
    ''' The getter returns the stored list itself, so a caller's edits change it; the setter stores
    ''' a copy, so later edits to the caller's list do not.
    ''' </summary>
    Public Property EmergencyCardSlotLocation As List(Of Integer)
        Get
            If Not IsNothing(m_listEmergencyCardSlotLocation) Then
                Return m_listEmergencyCardSlotLocation
            Else
                Return Nothing
            End If
        End Get
        Set(value As List(Of Integer))
            If Not IsNothing(value) Then
                m_listEmergencyCardSlotLocation = New List(Of Integer)
                m_listEmergencyCardSlotLocation.AddRange(value.ToArray)
            End If
        End Set
    End Property
    Public EventManager As Object
    Public GrowthDay As Object
    Private m_listHumiditySensorsStatus As List(Of EXIST_STATUS)
    ''' <summary>
    ''' Copied element by element into a new list; Nothing is ignored and keeps the previous list.
    ''' </summary>
    Public Property HumiditySensorsStatus As EXIST_STATUS()
        Get
            If Not IsNothing(m_listHumiditySensorsStatus) Then
                Return m_listHumiditySensorsStatus.ToArray
            Else
                Return Nothing
            End If

        End Get
        Set(value As EXIST_STATUS())
            If Not IsNothing(value) Then
                m_listHumiditySensorsStatus = New List(Of EXIST_STATUS)
                For i As Integer = 0 To value.Length - 1
                    m_listHumiditySensorsStatus.Add(value(i))
                Next
            End If
        End Set
    End Property
    Public IsBigEndian As Object
    Public IsWriteOffLineMode As Boolean
    Public LangCollection As Object
    Public LengthUnit As Object
    Public PressureUnit As Object
    Public RainUnit As Object
    ''' <summary>
    ''' The controllers' settings that the tables take by name (SetPreferencesValues): each controller
    ''' class sets those its tables read (FeedInventory: each controller's settings class has its own).
    ''' </summary>
    Public ACType As Object
    Public AdvanceFeed As Object
    Public AllowNatural As Object
    Public ArmControllerType As Object
    Public ByWeightCurvePoint As Object
    Public CalibSensor1 As Object
    Public CalibSensor2 As Object
    Public CalibSensor3 As Object
    Public CalibSensor4 As Object
    Public CalibSensor5 As Object
    Public Configurator As Object
    Public ControllerType As Object
    Public ControllerVersionMajor As Object
    Public ControllerVersionMinor As Object
    Public ControllerVersionRevision As Object
    Public CurveSelector As Object
    Public DevicesGroupsManager As Object
    Public EmptyHouse As Object
    Public EnableChill As Object
    Public FeedArea As Object
    Public FeedCycleInCycle As Object
    Public FeedScale As Object
    Public FeedScaleFlag As Object
    Public FirstTunnelLevel As Object
    Public GrowingZone As Object
    Public HeatMode As Object
    Public HistoryViewItems As Object
    Public IsHumEnable As Object
    Public IsTriac As Object
    Public LevelControl As Object
    Public Lines_Qty As Object
    Public ListRelaySwitchCardType As Object
    Public MemoryVersion As Object
    Public MinMaxMode As Object
    Public MinimumVentilation As Object
    Public NOFRelayForType As Object
    Public NaturalVentilation As Object
    Public NofAnalogInputCards As Object
    Public NumberOfSilos As Object
    Public PlatinumVersion301AndUp As Object
    Public PressureCardFailed As Object
    Public ProductionType As Object
    Public RFS6Type As Object
    Public RSW2Feed_By_Qty As Object
    Public RSW2Feed_Cycle As Object
    Public RSW2Type As Object
    Public RelaysCardInfo As Object
    Public SensorTemperatureLimit As Object
    Public SiloSelected As Object
    Public SmartCurve As Object
    Public SmartType As Object
    Public SmartTypeOriginal As Object
    Public TemperatureSensor3Function As Object
    Public TunnelLevel As Object
    Public TunnelVentilation As Object
    Public VarFanBy As Object
    Public VentLevel As Object
    Public WodReduce As Object
    Public ZoneInletOpMode As Object
    Public platinumtype As Object
    Private m_listRelatedTables As List(Of Object)
    ''' <summary>
    ''' Same get and set rules as EmergencyCardSlotLocation: the stored list is returned directly,
    ''' and incoming lists are copied.
    ''' </summary>
    Public Property RelatedTables As List(Of Object)
        Get
            If Not IsNothing(m_listRelatedTables) Then
                Return m_listRelatedTables
            Else
                Return Nothing
            End If
        End Get
        Set(value As List(Of Object))
            If Not IsNothing(value) Then
                m_listRelatedTables = New List(Of Object)
                m_listRelatedTables.AddRange(value.ToArray)
            End If
        End Set
    End Property
    Private m_listRelaysLayout As List(Of Object)
    ''' <summary>
    ''' Returns a fresh array on each get; setting Nothing keeps the current list.
    ''' </summary>
    Public Property RelaysLayout As Object()
        Get
            If Not IsNothing(m_listRelaysLayout) Then
                Return m_listRelaysLayout.ToArray
            Else
                Return Nothing
            End If
        End Get
        Set(value As Object())
            If Not IsNothing(value) Then
                m_listRelaysLayout = New List(Of Object)
                m_listRelaysLayout.AddRange(value)
            End If
        End Set
    End Property
    Private m_listRelayStatus As List(Of RelayStatus)
    ''' <summary>
    ''' Values are copied one at a time into a new list; a Nothing value leaves the previous list in
    ''' place.
    ''' </summary>
    Public Property RelayStatus As RelayStatus()
        Get
            If Not IsNothing(m_listRelayStatus) Then
                Return m_listRelayStatus.ToArray
            Else
                Return Nothing
            End If
        End Get
        Set(value As RelayStatus())
            If Not IsNothing(value) Then
                m_listRelayStatus = New List(Of RelayStatus)
                For i As Integer = 0 To value.Length - 1
                    m_listRelayStatus.Add(value(i))
                Next
            End If
        End Set
    End Property
    Public ScaleMode As ScaleMode
    Public ScaleModeBro As ScaleModeBro

    Public CurveSelectorBre As CurveSelectorBre
    Public SetForm As Object
    Public SetTemperature As Object
    Public SpeedUnit As Object
    Public TableCaption As Object
    Public TableName As Object
    Public TableSize As Object
    Public Table_Version As Object
    Public TargetPressure As Object
    Private m_listTemperatureSensors As List(Of Short)
    Public Property TemperatureSensors As List(Of Short)
        Get
            If Not IsNothing(m_listTemperatureSensors) Then
                Return m_listTemperatureSensors
            Else
                Return Nothing
            End If
        End Get
        Set(value As List(Of Short))
            If Not IsNothing(value) Then
                m_listTemperatureSensors = New List(Of Short)
                m_listTemperatureSensors.AddRange(value.ToArray)
            End If
        End Set
    End Property
    Public TableContainerAssemblyName As String

    Public TemperatureUnit As Object
    Public VentMode As Object
    Public WeightUnit As Object
    Public FeedByQuantity As Object
    Public ZeroPressure As Object
    Public SaveHistoryTableDatabaseFunction As Action(Of DataTable)
    Public SetRelayLanguageGetStringFunction As cTable.GetRelayLanguageStringDelegate
    Public m_objControllerCommandsSet As XElement
    ''' <summary>
    ''' The setter stores a deep copy made by the XElement copy constructor, which throws
    ''' ArgumentNullException for Nothing. Because the backing field is Public, assigning it
    ''' directly skips the copy.
    ''' </summary>
    Public Property ControllerCommandsSet As XElement
        Get
            Return m_objControllerCommandsSet
        End Get
        Set(value As XElement)
            If Not m_objControllerCommandsSet Is Nothing Then
                m_objControllerCommandsSet = Nothing
            End If
            m_objControllerCommandsSet = New XElement(value)
        End Set
    End Property
    Public FuncCreateReferenceToTableObject As Func(Of String, cTable)
    Public GetTableSizeAndVersion As FuncGetTableSizeAndVersion
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs its body once, guarded by disposedValue, and does the same work whether disposing
        ' is True or False. Because RelatedTables returns the stored list, a caller still holding
        ' that list sees its entries set to Nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If
            If Not IsNothing(m_listAnalogOutputs) Then
                For i As Integer = 0 To m_listAnalogOutputs.Count - 1
                    m_listAnalogOutputs(i) = Nothing
                Next

                m_listAnalogOutputs = Nothing
            End If

            m_listEmergencyCardSlotLocation = Nothing
            m_listHumiditySensorsStatus = Nothing

            If Not IsNothing(m_listRelatedTables) Then
                For i As Integer = 0 To m_listRelatedTables.Count - 1
                    m_listRelatedTables(i) = Nothing
                Next
                m_listRelatedTables = Nothing
            End If
            If Not IsNothing(m_listRelaysLayout) Then
                For i As Integer = 0 To m_listRelaysLayout.Count - 1
                    m_listRelaysLayout(i) = Nothing
                Next

                m_listRelaysLayout = Nothing
            End If


            m_listRelayStatus = Nothing
            m_listTemperatureSensors = Nothing
            SaveHistoryTableDatabaseFunction = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
''' <summary>
''' One scale's results: two Byte statistics, two Short values and a Single weight.
''' </summary>
Public Structure ScaleControllerData
    Public CV As Byte
    Public Uniformity As Byte
    Public NumOfWeights As Short
    Public StandardDev As Short
    Public Weight As Single
End Structure

''' <summary>
''' Members follow the field order of ScaleControllerData, numbered 0 to 4.
''' </summary>
Friend Enum ScaleStructMember As Integer
    CV
    Uniformity
    NumOfWeights
    StandardDev
    Weight
End Enum

''' <summary>
''' The five scales are numbered 0 to 4, and TotalScales, at 5, is their count; the later members
''' are aliases sharing those values, so converting one of them to text may give any of its names.
''' </summary>
Public Enum ScalesTypes As Integer
    Scale1Female1 = 0
    Scale2Male1
    Female2
    Male2
    Common
    TotalScales
    FemaleScale2 = Female2
    MaleScale2 = Male2
    CommonScale = Common
    Scale_2Male1 = Scale2Male1
    Female_2 = Female2
    Male_2 = Male2
End Enum
