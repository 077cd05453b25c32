Option Explicit On
Option Strict On

Partial Public Class SystemParameters
    Inherits cSmartTable

    Private Const ParamNameColumn As Byte = 2 'For keeping backward compatibility to the .CSV structure Used for language translation files

    Private m_intValue As Object 'Just general variable for filling values in the table, for code readabillity
    'control to hold the combo box of the relays
    Protected combo_rows As New List(Of Object)
    Protected Cellformat As New SortedList(Of Int16, String)

#Region "Fields"

    Private m_structSystemParameters As structSystemParameters

    Private m_dgt As DalnoMex.datagridTable

    'مؤشر السطر الحالي
    Private m_intRowIndex As Integer

    'Will hold the relation between relay name and row index
    Private m_listIntRelaysRowsIndexes As New SortedList(Of RelaysNames, Integer)

    'Will keep information for each kind of system , which devices/tunnels should it show (Smart 4/Smart 8/Smart 10)
    Private m_listStrTunnelWithTriacSmart4 As New List(Of String)
    Private m_listStrTunnelWithTriacSmart8 As New List(Of String)
    Private m_listStrTunnelWithTriacSmart10 As New List(Of String)

    'Will keep information for each kind of system , which devices/tunnels should it show (Smart 4/Smart 8/Smart 10) - without triac
    Private m_listStrTunnelNoTriacSmart4 As New List(Of String)
    Private m_listStrTunnelNoTriacSmart8 As New List(Of String)
    Private m_listStrTunnelNoTriacSmart10 As New List(Of String)

    Private m_listTunnelWithTriac As New SortedList(Of Int16, List(Of String))
    Private m_listTunnelNoTriac As New SortedList(Of Int16, List(Of String))

    Private m_listTunnelobj As New SortedList(Of Boolean, SortedList(Of Int16, List(Of String)))

    'Hold parameter values
    Private m_listStrTempCurve As New List(Of String)
    Private m_listStrTemp3_In_Out As New List(Of String)
    Private m_listStrAllow_Natural As New List(Of String)
    Private m_listAnalog1 As New SortedList(Of Analog_Outputs, String)
    Private m_listAnalog2 As New SortedList(Of Analog_Outputs, String)
    ''' <summary>
    ''' Choices allowed on analog output 1. NONE is first in each of these lists, so the lists share
    ''' a "no output" entry.
    ''' </summary>
    Private AnalogTransmit1 As New List(Of Analog_Outputs) From {Analog_Outputs.NONE, Analog_Outputs.VAR_FAN, Analog_Outputs.INLET}
    Private AnalogTransmit2 As New List(Of Analog_Outputs) From {Analog_Outputs.NONE, Analog_Outputs.VAR_HEATER}
    ''' <summary>
    ''' Output 2 choices with VAR_FAN added. The lists are kept separate so one can change without
    ''' the other.
    ''' </summary>
    Private AnalogTransmit2New As New List(Of Analog_Outputs) From {Analog_Outputs.NONE, Analog_Outputs.VAR_FAN, Analog_Outputs.VAR_HEATER}
    Private m_listStrTempUnit As New List(Of String)
    Private m_listStrVarFanBy As New List(Of String)
    Private m_listStrm_Digital As New List(Of String)
    Private m_listStrm_Pot As New List(Of String)
    Private m_listStrm_History As New List(Of String)

    Private m_listStrm_Empty_House As New List(Of String)
    Private m_objRelayHelper As RelayOptionManager

#End Region

    Public Sub New()
        ' Runs first, so every property below reads fields set by initialize rather than the bare
        ' structure defaults.
        m_structSystemParameters.initialize()
        m_intTableCommandID = 27
        _ShowColumnsHeader = False
        enable_send_to = False
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Curve Temperature (0=Inlet , 1=Outlet)
    ''' </summary>
    Public ReadOnly Property mTemp_Curve As Byte
        Get
            ' Returned without a range check, so values other than 0 and 1 pass through unchanged.
            Return m_structSystemParameters.Temp_Curve
        End Get

    End Property
    ''' <summary>
    ''' Outdoor Temp. (0=Outlet , 1=Inlet &amp; Outlet)
    ''' </summary>
    Public ReadOnly Property mTemp3_In_Out As Byte
        Get
            Return m_structSystemParameters.Temp3_In_Out
        End Get
    End Property
    ''' <summary>
    ''' Allow Tunnel Blower to 
    ''' </summary>
    Public ReadOnly Property mAllow_Natural As Byte
        Get
            Return m_structSystemParameters.Allow_Natural
        End Get
    End Property
    Public ReadOnly Property mAnalogOutput1() As Byte
        Get
            ' CByte raises an OverflowException if the stored output value falls outside 0 to 255,
            ' so this getter can throw instead of truncating.
            Return CByte(m_structSystemParameters.Ana_Output1)
        End Get
    End Property

    Public ReadOnly Property mAnalogOutput2() As Byte
        Get
            ' Same conversion as output 1, with the same OverflowException if the value is outside
            ' the byte range.
            Return CByte(m_structSystemParameters.Ana_Output2)
        End Get
    End Property

    Public ReadOnly Property mEmptyHouse As Byte
        Get
            Return m_structSystemParameters.Empty_House
        End Get
    End Property

    Public ReadOnly Property TempUnitSetup As DalnoMex.TempUnits
        Get
            ' Only 0 maps to Celsius; every other stored value, not just 1, is reported as
            ' Fahrenheit.
            If (m_structSystemParameters.Temp_Unit = 0) Then
                'if the temp unit setup is Celsius
                Return DalnoMex.TempUnits.Celsius
            Else
                'if the temp unit setup is Fahrenheit
                Return DalnoMex.TempUnits.Fahrenheit
            End If
        End Get
    End Property
#End Region
End Class
