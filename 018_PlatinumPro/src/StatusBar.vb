' Unpacks a status record received from the controller into a private holder object and exposes
' its fields as read-only properties. The constructor creates the holder and sets the table's
' command ID, then CopyData fills the holder from conv_buf, and the properties read from it.
' SignaturesHasChanged and AlarmFlagHasChange compare the current value with a stored reference
' and update that reference, so reading either property changes state. A repeated read returns
' False until the controller's value changes again.
Option Explicit On
Imports System.Runtime.InteropServices
Imports DalnoMex

Public Class StatusBar
    Inherits cPlatinumProTable

    Private m_objStatusBarInfoData As StatusBarInfoData
    ''' <summary>
    ''' Last signature byte seen by SignaturesHasChanged. It starts at 0, so the first non-zero
    ''' signature read counts as a change.
    ''' </summary>
    Private m_intSignatureReference As Integer = 0
    ''' <summary>
    ''' Last alarm flag seen by AlarmFlagHasChange. It starts at 0 in the same way.
    ''' </summary>
    Private m_intAlarmReference As Integer = 0

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub


    Public ReadOnly Property ControllerReadSignature As Byte
        Get
            ' Returns the same raw byte as SignatureHasChanged and leaves the stored reference
            ' untouched.
            Return m_objStatusBarInfoData.m_boolSignatureHasChanged
        End Get
    End Property

    Public ReadOnly Property RNBLSignature As Integer
        Get
            Return m_intSignatureReference
        End Get
    End Property

    Public ReadOnly Property SignaturesHasChanged As Boolean
        Get
            ' For example, with a reference of 0 and a controller byte of 3, the first read
            ' returns True and stores 3, and the next read returns False.
            If m_intSignatureReference <> m_objStatusBarInfoData.m_boolSignatureHasChanged Then
                m_intSignatureReference = m_objStatusBarInfoData.m_boolSignatureHasChanged
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSiren As Boolean
        Get
            ' Any non-zero alarm byte counts as a siren.
            If m_objStatusBarInfoData.m_intAlarmFlag > 0 Then Return True
            Return False
        End Get
    End Property

    Public ReadOnly Property GrowthDay As Integer
        Get
            Return m_objStatusBarInfoData.m_intGrowthDay
        End Get
    End Property

    Public ReadOnly Property Time As String
        Get
            ' The time is a Short in DOS time format, converted to text on every read; Hour and
            ' Minute split that text on colons.
            Return CStr(Utilities.FromDosTimeFormatToTime(m_objStatusBarInfoData.m_intTime, Date_Part.Time))
        End Get
    End Property

    Public ReadOnly Property Hour As String
        Get
            Dim TimeSplitted As String() = Nothing
            ' Each call converts the time again; Hour is the text before the first colon, and
            ' Minute needs at least one colon to index element 1.
            TimeSplitted = Time.Split(":"c)
            Return TimeSplitted(0)
        End Get
    End Property

    Public ReadOnly Property Minute As String
        Get
            Dim TimeSplitted As String() = Nothing
            TimeSplitted = Time.Split(":"c)
            Return TimeSplitted(1)
        End Get
    End Property

    Public ReadOnly Property AlarmFlagHasChange As Boolean
        Get
            ' Works like SignaturesHasChanged: the first differing read stores the new value and
            ' returns True.
            If m_objStatusBarInfoData.m_intAlarmFlag <> m_intAlarmReference Then
                m_intAlarmReference = m_objStatusBarInfoData.m_intAlarmFlag
                Return True
            End If

            Return False


        End Get
    End Property

    Public ReadOnly Property AlarmFlag As Byte
        Get
            Return m_objStatusBarInfoData.m_intAlarmFlag
        End Get
    End Property

    Public ReadOnly Property HouseMode As Byte
        Get
            Return m_objStatusBarInfoData.m_charHouseMode
        End Get
    End Property

    Public ReadOnly Property ControllerLocked As Boolean
        Get
            Return m_objStatusBarInfoData.m_boolIsControllerLocked
        End Get
    End Property

    Public ReadOnly Property CurrentUser As Byte
        Get
            Return m_objStatusBarInfoData.m_intCurrentUser
        End Get
    End Property

    Public ReadOnly Property SignatureHasChanged As Byte
        Get
            Return m_objStatusBarInfoData.m_boolSignatureHasChanged
        End Get
    End Property



    Public Sub New()
        m_intTableCommandID = 264
        ' Because the holder is created here, the properties can be read before any CopyData call
        ' and then return the field defaults.
        m_objStatusBarInfoData = New StatusBarInfoData()
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Every call passes the same index, which starts at 1, and the calls run in a fixed order;
        ' reordering them changes which bytes each field receives. Each call uses
        ' ReadFromController whatever data_direction is passed.
        Dim index As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_intGrowthDay, DataDirection.ReadFromController, index)
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_intTime, DataDirection.ReadFromController, index)
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_intAlarmFlag, DataDirection.ReadFromController, index)
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_charHouseMode, DataDirection.ReadFromController, index)
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_boolSignatureHasChanged, DataDirection.ReadFromController, index)
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_boolIsControllerLocked, DataDirection.ReadFromController, index)
        Utilities.ElementConverterA(conv_buf, m_objStatusBarInfoData.m_intCurrentUser, DataDirection.ReadFromController, index)
    End Sub


    ''' <summary>
    ''' m_boolSignatureHasChanged is a Byte that the change check compares by number, not a Boolean.
    ''' </summary>
    Private Class StatusBarInfoData
        Public m_intGrowthDay As Integer
        Public m_intTime As Short
        Public m_intAlarmFlag As Byte
        Public m_charHouseMode As Byte
        Public m_boolSignatureHasChanged As Byte
        Public m_boolIsControllerLocked As Boolean
        Public m_intCurrentUser As Byte
    End Class


End Class
