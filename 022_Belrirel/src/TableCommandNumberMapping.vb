' Defines a set of controller tables, each of which sets its table command number in the
' constructor and maps a small fixed set of fields to and from the shared buffer conv_buf.
' CopyData checks Table_Version and, for the version a class handles (1 for most, 6 for FeedCon, 5
' or 6 for PlugAndPlay), calls a routine that passes every field to Utilities.ElementConverter,
' one element per call, in a fixed order. Any other version converts nothing. Callers read the
' last converted values through indexers or properties; some of these are 1-based with a range
' check and others index the array directly. PlugAndPlay differs in that its arrays exist only
' after InitializeTable builds a structure sized for the current version.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class ServiceHumidity
    Inherits cTable

    ''' <summary>
    ''' Two readings. HumidityService indexes this array directly, so only 0 and 1 are valid, and
    ''' any other index throws IndexOutOfRangeException.
    ''' </summary>
    Private hum(1) As Single
    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 76
    End Sub

    ' Instantiate a ServiceHumidity object in your code, and refer to HumidityService(0) to obtain service humidity 1 and HumidityService(1) to obtain service humidity 2.
    Default Public ReadOnly Property HumidityService(ByVal index As Int32) As Single
        Get
            Return Me.hum(index)
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only table version 1 is mapped. For any other version, conv_buf and hum are left as they
        ' were.
        If Table_Version = 1 Then

            CopyDataVer1(data_direction)

        End If

    End Sub
   
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim num_of_elements As Int32 = 1

        ' No offset is passed to either call, so the call order alone puts hum(0) ahead of hum(1).
        ' Swapping the calls swaps which reading each element receives.
        Utilities.ElementConverter(conv_buf, hum(0), data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, hum(1), data_direction, num_of_elements, Me.IsBigEndian)
    End Sub

    ''' <summary>
    ''' Returns a constant False without touching dg_display. The remaining grid overrides are
    ''' empty, so HumidityService is the only way this class exposes its values.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return False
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

Public Class WeatherOut
    Inherits cTable

    ''' <summary>
    ''' Field order matches the conversion order in CopyDataVer1: one Int16 followed by five
    ''' Singles. Only Wind_Direction is exposed, through WindDirection.
    ''' </summary>
    Private Structure WeatherOut_Struct
        Dim Rain As Int16
        Dim Humidity As Single
        Dim temp As Single
        Dim Wind_Speed As Single
        Dim Rain_Flow As Single
        Dim Wind_Direction As Single
    End Structure

    Private weather As WeatherOut_Struct

    ' Instantiate a WeatherOut object in your code, and refer to WindDirection to obtain wind direction.
    Public ReadOnly Property WindDirection() As Single
        Get
            Return Me.weather.Wind_Direction
        End Get

    End Property

    Public Sub New()
        MyBase.New()

        Me.m_intTableCommandID = 128

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Version 1 is the only layout handled; any other version leaves weather unchanged.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return False
    End Function

    Public Overrides Sub SetRowsAndColsNum()
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1

        ' Each field goes to ElementConverter with its own type, first the Int16 Rain and then
        ' five Singles. A new field must be added here in the same position it takes in
        ' WeatherOut_Struct, because no offset is passed and order is all that separates the
        ' fields.
        Utilities.ElementConverter(conv_buf, weather.Rain, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, weather.Humidity, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, weather.temp, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, weather.Wind_Speed, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, weather.Rain_Flow, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, weather.Wind_Direction, data_direction, num_of_elements, Me.IsBigEndian)

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub
End Class

Public Class ScaleReference
    Inherits cTable

    ''' <summary>
    ''' Item reads and writes these two elements directly, so only indices 0 and 1 are valid, and
    ''' others throw IndexOutOfRangeException.
    ''' </summary>
    Private scale_reference(1) As Single
    Public Sub New()
        MyBase.New()

        Me.m_intTableCommandID = 79
        ' Within this file, this is the only table that hides the column header and sets
        ' enable_send_to, and the only one with a settable indexer.
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    ' Instantiate a ScaleReference object in your code, and refer to Item(0) to obtain reference 1 and Item(1) to obtain reference 2.
    Default Public Property Item(ByVal index As Int32) As Single
        Get
            Return Me.scale_reference(index)
        End Get
        Set(ByVal value As Single)
            scale_reference(index) = value
        End Set
    End Property


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then

            CopyDataVer1(data_direction)

        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim num_of_elements As Int32 = 1

        ' Reference 1 is converted before reference 2; the call order fixes which element each
        ' receives.
        Utilities.ElementConverter(conv_buf, scale_reference(0), data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, scale_reference(1), data_direction, num_of_elements, Me.IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return False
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

Public Class AlarmStatus
    Inherits cTable
    ''' <summary>
    ''' An upper bound of 121 gives 122 bytes, one per alarm. Status maps alarm numbers 1 to 122
    ''' onto indices 0 to 121.
    ''' </summary>
    Private alarm_status(121) As Byte
    Public Sub New()
        MyBase.New()

        Me.m_intTableCommandID = 96
    End Sub

    ' Instantiate an AlarmStatus object in your code, and refer to Status(n) to obtain the status at alarm n, where n is between 1 - 122.
    Default Public ReadOnly Property Status(ByVal index As Int32)
        Get
            ' The range check stands in for the array bound. Status(1) returns alarm_status(0) and
            ' Status(122) returns alarm_status(121), while Status(0) or Status(123) shows a
            ' message box and returns 0 instead of throwing.
            If index > 0 And index < 123 Then
                Return alarm_status(index - 1)
            Else
                MessageBox.Show("No alarm status " & index)
                Return 0
            End If
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1
        Dim i As Int32
        ' The loop runs from 1 to 122 and subtracts one, so all 122 bytes are converted in index
        ' order 0 to 121, one element per call.
        For i = 1 To 122
            Utilities.ElementConverter(conv_buf, alarm_status(i - 1), data_direction, num_of_elements, Me.IsBigEndian)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return False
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

Public Class PlugAndPlay
    Inherits cEmptyTable

    ''' <summary>
    ''' Holds the version-specific layout. Its arrays are Nothing until InitializeTable builds it,
    ''' so CopyData and Digital rely on InitializeTable having run first.
    ''' </summary>
    Private m_objPlugAndPlay_Struct As Belrirel.PlugAndPlay.PlugAndPlay_Struct

    ''' <summary>
    ''' Fixes the slot array at five bytes for every table version.
    ''' </summary>
    Private Const NUMBER_OF_SLOTS As Int32 = 5

    Structure scale_p_and_p
        Dim c_s As Byte
    End Structure

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 22
    End Sub

    Public ReadOnly Property Alarm() As Byte
        Get
            Return Me.m_objPlugAndPlay_Struct.alarm
        End Get
    End Property

    Public ReadOnly Property AnalogOut() As Byte
        Get
            Return Me.m_objPlugAndPlay_Struct.analog_out
        End Get
    End Property

    Default Public ReadOnly Property AnalogIn(index As Int32) As Byte
        Get
            ' 1-based: AnalogIn(1) and AnalogIn(2) map to analog_in(0) and analog_in(1), while 0
            ' or 3 throws IndexOutOfRangeException. Because it is the default property, the object
            ' can be indexed directly.
            Return Me.m_objPlugAndPlay_Struct.analog_in(index - 1)
        End Get
    End Property

    Public ReadOnly Property Digital(index As Int32) As Byte
        Get
            ' 0-based and guarded only at the upper end. Under version 6, digital has one element,
            ' so Digital(1) returns 0. Under versions up to 5, Digital(1) returns digital(1). A
            ' negative index still throws.
            If index >= m_objPlugAndPlay_Struct.digital.Length Then
                Return 0
            Else
                Return Me.m_objPlugAndPlay_Struct.digital(index)
            End If

        End Get
    End Property

    Public ReadOnly Property Scales() As Byte
        Get
            Return Me.m_objPlugAndPlay_Struct.scale
        End Get
    End Property

    Public Structure PlugAndPlay_Struct
        Dim alarm As Byte
        Dim slot As Byte()
        Dim analog_in As Byte()
        Dim digital As Byte()
        Dim analog_out As Byte
        Dim scale As Byte
        ''' <summary>
        ''' Builds the arrays that both CopyData routines iterate over, with the length of digital
        ''' depending on the version.
        ''' </summary>
        Sub New(PNP_TableVersion As TableVersion)
            ReDim slot(NUMBER_OF_SLOTS - 1)
            ReDim analog_in(1)
            ' Versions from 0 through TABLE_VERSION_5 get two digital bytes and TABLE_VERSION_6
            ' gets one. Any other version leaves digital as Nothing.
            Select Case PNP_TableVersion
                Case 0 To TableVersion.TABLE_VERSION_5
                    ReDim digital(1)
                Case TableVersion.TABLE_VERSION_6
                    ReDim digital(0)

            End Select
        End Sub

    End Structure


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        ' Base initialization runs first. The struct is then rebuilt from m_enumTableVersion,
        ' which replaces any earlier contents with zeroed fields and fresh arrays.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Me.m_objPlugAndPlay_Struct = New PlugAndPlay_Struct(Me.m_enumTableVersion)

        ' The size is taken after the struct is rebuilt, so it comes from the struct built for
        ' this version.
        Me.m_intTotalTableDataSize = Utilities.sizeof(Me.m_objPlugAndPlay_Struct)

    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only versions 5 and 6 are converted, although the struct constructor also sizes versions
        ' below 5. Those versions leave conv_buf and the struct untouched.
        If Table_Version = 5 Then
            CopyDataVer5(data_direction)
        ElseIf Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If

    End Sub


    ''' <summary>
    ''' Version 5 order: alarm, five slots, two analog inputs, two digital bytes, analog_out and
    ''' scale, for 12 single-byte conversions in all.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1
        Dim i, j As Int32
        Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.alarm, data_direction, num_of_elements, Me.IsBigEndian)
        For i = 0 To m_objPlugAndPlay_Struct.slot.Length - 1
            Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.slot(i), data_direction, num_of_elements, Me.IsBigEndian)
        Next
        For i = 0 To m_objPlugAndPlay_Struct.analog_in.Length - 1
            Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.analog_in(i), data_direction, num_of_elements, Me.IsBigEndian)
        Next
        For j = 0 To m_objPlugAndPlay_Struct.digital.Length - 1
            Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.digital(j), data_direction, num_of_elements, Me.IsBigEndian)
        Next
        Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.analog_out, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.scale, data_direction, num_of_elements, Me.IsBigEndian)

    End Sub

    ''' <summary>
    ''' Version 6 moves the single digital byte to just after alarm, ahead of the slots: alarm,
    ''' digital, five slots, two analog inputs, analog_out and scale, for 11 conversions. The loop
    ''' bounds come from the array lengths, so the struct must have been built for version 6.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1
        Dim i, j As Int32
        Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.alarm, data_direction, num_of_elements, Me.IsBigEndian)
        For i = 0 To m_objPlugAndPlay_Struct.digital.Length - 1
            Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.digital(i), data_direction, num_of_elements, Me.IsBigEndian)
        Next
        For i = 0 To m_objPlugAndPlay_Struct.slot.Length - 1
            Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.slot(i), data_direction, num_of_elements, Me.IsBigEndian)
        Next
        For j = 0 To m_objPlugAndPlay_Struct.analog_in.Length - 1
            Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.analog_in(j), data_direction, num_of_elements, Me.IsBigEndian)
        Next
        Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.analog_out, data_direction, num_of_elements, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objPlugAndPlay_Struct.scale, data_direction, num_of_elements, Me.IsBigEndian)
    End Sub


End Class

Public Class LpcVersion
    Inherits cTable

    ''' <summary>
    ''' Eight bytes. NumOfVersions accepts 1 to 8, so NumOfVersions(1) returns lpc(0), and
    ''' NumOfVersions(9) shows a message box and returns 0.
    ''' </summary>
    Private lpc(7) As Byte
    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 127
    End Sub

    Default Public ReadOnly Property NumOfVersions(ByVal index As Int32) As Byte
        Get
            If index > 0 And index < 9 Then
                Return lpc(index - 1)
            Else
                MessageBox.Show("No lpc " & index)
                Return 0
            End If
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then

            CopyDataVer1(data_direction)

        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1
        ' Converts all eight bytes in index order, one element per call.
        For i As Int32 = 0 To 7
            Utilities.ElementConverter(conv_buf, lpc(i), data_direction, num_of_elements, Me.IsBigEndian)
        Next

    End Sub
    ''' <summary>
    ''' Returns True without touching dg_display, as DayRunTime and MinuteRunTime also do, while the
    ''' humidity, weather, scale, alarm and feed tables return False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True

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

Public Class DayRunTime
    Inherits cTable

    ''' <summary>
    ''' A single Int16, returned unchanged by Item and converted only under table version 1.
    ''' </summary>
    Private day_run_time As Int16

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 11
    End Sub

    Public ReadOnly Property Item() As Int16
        Get
            Return Me.day_run_time
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then

            CopyDataVer1(data_direction)

        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1

        Utilities.ElementConverter(conv_buf, day_run_time, data_direction, num_of_elements, Me.IsBigEndian)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True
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

Public Class MinuteRunTime
    Inherits cTable

    Private minute_run_time As Int16

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 77
    End Sub

    ' Instantiate a MinuteRunTime object in your code, and refer to Item to obtain the minute
    ' component of the run time of the controller.
    Public ReadOnly Property Item() As Int16
        Get
            Return Me.minute_run_time
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Version 1 is the only layout handled; any other version leaves minute_run_time
        ' unchanged.
        If Table_Version = 1 Then

            CopyDataVer1(data_direction)

        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1

        Utilities.ElementConverter(conv_buf, minute_run_time, data_direction, num_of_elements, Me.IsBigEndian)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return True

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

Public Class FeedCon
    Inherits cTable

    ''' <summary>
    ''' An upper bound of 1 gives two Singles. TotalFeedInv subtracts one from its index, so 1 and 2
    ''' map to elements 0 and 1, and an index of 0 or 3 throws IndexOutOfRangeException.
    ''' </summary>
    Private total_inv_silo(1) As Single
    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 131
    End Sub

    ' Instantiate a FeedCon object in your code, and refer to TotalFeedInv(1) to obtain the invalid total feed counter of silo1 and TotalFeedInv(2) to obtain the invalid total feed counter of silo2.
    Default Public Property TotalFeedInv(ByVal index As Int32) As Single
        Get
            Return Me.total_inv_silo(index - 1)
        End Get

        Set(value As Single)

            Me.total_inv_silo(index - 1) = value

        End Set
    End Property


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only table version 6 is handled here, unlike the version 1 tables above. Any other
        ' version leaves both values as they were.
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return False
    End Function

    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1
        ' Silo 1 is converted before silo 2. No offset is passed, so the call order sets their
        ' places in conv_buf.
        Utilities.ElementConverter(conv_buf, total_inv_silo(0), data_direction, num_of_elements, IsBigEndian)
        Utilities.ElementConverter(conv_buf, total_inv_silo(1), data_direction, num_of_elements, IsBigEndian)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub
End Class
