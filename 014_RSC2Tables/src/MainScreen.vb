' Map three fixed binary records and one history index onto typed fields. MainScreen holds a
' snapshot for two scales plus shared status and curve bytes. Its CopyData moves every field of
' MainScreen_Struct between conv_buf and main_screen in declaration order. Its read-only
' properties turn the stored integers into text through Language keys, or into view weights by
' dividing by 1000 and calling WeightToView. ReciveOnce carries two bytes, Type and Unit, and
' HistoryRSC2Indexes reads a single Short into the base's current controller table index.
Imports DalnoMex
Imports SolnoLio

'*****************************************************************
Public Class MainScreen
    Inherits cEmptyTable

    ''' <summary>
    ''' Byte codes 0 to 4 for the kinds of scale named in the comments beside them.
    ''' </summary>
    Enum eScaleType As Byte
        Bro = 0     'Broiler
        BreF = 1    'Breeder (Female)
        BreM = 2    'Breeder (Male)
        PulF = 3    'Pullets F
        PulM = 4    'Pullets M
    End Enum


    ''' <summary>
    ''' Field order here is the record order that CopyDataVer1 follows; fields ending in _1 and _2
    ''' hold the same measures for the first and second scale.
    ''' </summary>
    Public Structure MainScreen_Struct

        Dim AlarmStatus As Byte
        Dim time As Short
        Dim GrowthDay As Short
        Dim ScaleType_1 As Byte
        Dim AvWeight_1 As UShort
        Dim ReferenceWeight_1 As UShort
        Dim NoOfWeights_1 As UShort
        Dim S_D_1 As UShort
        Dim Uniformity_1 As UShort
        Dim Daily_Gain_1 As Short
        Dim C_V_1 As UShort
        Dim LastWeight_1 As Short
        Dim ScaleType_2 As Byte
        Dim AvWeight_2 As UShort
        Dim ReferenceWeight_2 As UShort
        Dim NoOfWeights_2 As UShort
        Dim S_D_2 As UShort
        Dim Uniformity_2 As UShort
        Dim Daily_Gain_2 As Short
        Dim C_V_2 As UShort
        Dim LastWeight_2 As Short
        Dim CurveType As Byte
        Dim CurveTypeBreScale1 As Byte
        Dim CurveTypeBreScale2 As Byte

    End Structure

    ''' <summary>
    ''' Starts as all zeros, so before the first CopyData every property reports zero-based values;
    ''' for example, AlarmStatus looks up the key RSC2_OFF_ON0.
    ''' </summary>
    Dim main_screen As MainScreen_Struct = Nothing

    'Constuctor
    Public Sub New()
        m_intTableCommandID = 10
    End Sub

    Public ReadOnly Property AlarmStatus() As String
        Get
            ' The status byte is appended to the key, so a value of 1 looks up RSC2_OFF_ON1.
            Return Language("RSC2_OFF_ON" & main_screen.AlarmStatus)
        End Get
    End Property

    Public ReadOnly Property ttime() As String
        Get
            ' The raw Short is handed to Utilities.FromNumToTime to produce the shown time text.
            Return Utilities.FromNumToTime(main_screen.time)
        End Get
    End Property

    Public ReadOnly Property Growth_Day() As Integer
        Get
            Growth_Day = main_screen.GrowthDay
        End Get
    End Property

    ''' <summary>
    ''' As the default property, an indexer call such as table(10) lands here. C_Type 10 gives the
    ''' localized name for the stored scale type, so type 2 looks up RSC2_ScaleType2. C_Type 11
    ''' gives the fixed label for scale 1, and any other code returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property ScaleType_1(ByVal C_Type As Byte) As String
        Get
            Select Case C_Type
                Case 10
                    Return Language("RSC2_ScaleType" & main_screen.ScaleType_1)
                Case 11
                    Return Language("RSC2_Scale1")
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Same codes as ScaleType_1 but reads the second scale; it is not the default property, so it
    ''' must be called by name.
    ''' </summary>
    Public ReadOnly Property ScaleType_2(ByVal C_Type As Byte) As String
        Get
            Select Case C_Type
                Case 10
                    Return Language("RSC2_ScaleType" & main_screen.ScaleType_2)
                Case 11
                    Return Language("RSC2_Scale2")
            End Select
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property AvWeight_1() As Single
        Get
            ' Stored integers are divided by 1000.0 before conversion, so 1850 becomes 1.85 before
            ' it reaches WeightToView; the same scaling applies to the other weight properties
            ' below.
            Return WeightToView(main_screen.AvWeight_1 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property AvWeight_2() As Single
        Get
            Return WeightToView(main_screen.AvWeight_2 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property ReferenceWeight_1() As Single
        Get
            Return WeightToView(main_screen.ReferenceWeight_1 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property ReferenceWeight_2() As Single
        Get
            Return WeightToView(main_screen.ReferenceWeight_2 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property S_D_1() As Single
        Get
            Return WeightToView(main_screen.S_D_1 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property S_D_2() As Single
        Get
            Return WeightToView(main_screen.S_D_2 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property Daily_Gain_1() As Single
        Get
            ' Daily_Gain is a signed Short, so a loss carries through, and -120 becomes -0.12.
            Return WeightToView(main_screen.Daily_Gain_1 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property Daily_Gain_2() As Single
        Get
            Return WeightToView(main_screen.Daily_Gain_2 / 1000.0)
        End Get
    End Property

    ''' <summary>
    ''' Counts, uniformity and C_V values are returned as stored, with no scaling or unit
    ''' conversion.
    ''' </summary>
    Public ReadOnly Property NoOfWeights_1() As UShort
        Get
            Return main_screen.NoOfWeights_1
        End Get

    End Property

    Public ReadOnly Property NoOfWeights_2() As UShort
        Get
            Return main_screen.NoOfWeights_2
        End Get

    End Property

    Public ReadOnly Property Uniformity_1() As UShort
        Get
            Return main_screen.Uniformity_1
        End Get
    End Property

    Public ReadOnly Property Uniformity_2() As UShort
        Get
            Return main_screen.Uniformity_2
        End Get
    End Property

    Public ReadOnly Property C_V_1() As UShort
        Get
            Return main_screen.C_V_1
        End Get
    End Property

    Public ReadOnly Property C_V_2() As UShort
        Get
            Return main_screen.C_V_2
        End Get
    End Property

    ''' <summary>
    ''' LastWeight is also signed, unlike AvWeight, so negative stored values stay negative after
    ''' scaling.
    ''' </summary>
    Public ReadOnly Property LastWeight_1() As Single
        Get
            Return WeightToView(main_screen.LastWeight_1 / 1000.0)
        End Get
    End Property

    Public ReadOnly Property LastWeight_2() As Single
        Get
            Return WeightToView(main_screen.LastWeight_2 / 1000.0)
        End Get
    End Property


    ''' <summary>
    ''' Curve bytes are returned raw; their meaning is left to the caller.
    ''' </summary>
    Public ReadOnly Property Curve() As Byte
        Get
            Curve = main_screen.CurveType
        End Get
    End Property

    Public ReadOnly Property CurveBreScale1() As Byte
        Get
            CurveBreScale1 = main_screen.CurveTypeBreScale1
        End Get
    End Property

    Public ReadOnly Property CurveBreScale2() As Byte
        Get
            CurveBreScale2 = main_screen.CurveTypeBreScale2
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Record size is taken from the structure itself, so adding a field here and in
        ' CopyDataVer1 keeps TableSize in step. Both values are set after the base call, so they
        ' are the ones that remain.
        m_intRecordSize = Utilities.sizeof(main_screen)
        TableSize = m_intRecordSize
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' Each call converts one field between conv_buf and main_screen in the requested
        ' direction. The calls follow the structure's declaration order, so a change to either one
        ' should be mirrored in the other.
        Utilities.ElementConverter(conv_buf, main_screen.AlarmStatus, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.time, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.GrowthDay, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.ScaleType_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.AvWeight_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.ReferenceWeight_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.NoOfWeights_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.S_D_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.Uniformity_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.Daily_Gain_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.C_V_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.LastWeight_1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.ScaleType_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.AvWeight_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.ReferenceWeight_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.NoOfWeights_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.S_D_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.Uniformity_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.Daily_Gain_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.C_V_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.LastWeight_2, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.CurveType, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.CurveTypeBreScale1, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.CurveTypeBreScale2, data_direction, index, IsBigEndian)
    End Sub
End Class

'*****************************************************************
Public Class ReciveOnce
    Inherits SolnoLio.cRSC2Table

    ''' <summary>
    ''' Filled only by CopyData; the two properties expose it read-only.
    ''' </summary>
    Private m_structReceiveOnce As ReciveOnce_Struct

    Public Structure ReciveOnce_Struct
        Public Type As Byte
        Public Unit As Byte
    End Structure

    Public Sub New()
        m_intTableCommandID = 20
    End Sub

    Public ReadOnly Property Type() As Byte
        Get
            Return m_structReceiveOnce.Type
        End Get
    End Property

    Public ReadOnly Property Unit() As Byte
        Get
            Return m_structReceiveOnce.Unit
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Unlike MainScreen, no record size is set here; only the base initialization runs.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim index As Integer = 1
        ' Type is converted before Unit, matching the structure's field order.
        Utilities.ElementConverter(conv_buf, m_structReceiveOnce.Type, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structReceiveOnce.Unit, data_direction, index, IsBigEndian)

    End Sub

End Class

'*****************************************************************
'*****************************************************************

Public Class HistoryRSC2Indexes
    Inherits SolnoLio.HistoryTableIndex

    Public Sub New()
        m_intTableCommandID = 24
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Two bytes, the size of the one Short that CopyData converts.
        m_intTotalTableDataSize = 2

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)

        ' Starts at 0. Whatever value it holds after the conversion, in either direction, becomes
        ' the current controller table index.
        Dim cmd_row As Short = Nothing
        Dim elements_count As Short = 1

        Utilities.ElementConverter(conv_buf, cmd_row, data_direction, elements_count, IsBigEndian)
        m_intCurrentControllerTableIndex = cmd_row

    End Sub

End Class
