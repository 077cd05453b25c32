''' <summary>
''' Holds a begin time and an end time as 16-bit values and converts them to and from conv_buf,
''' begin first, for table version 6 only. It has no grid methods of its own. BirdScaleSetting_SEXED
''' reads and writes BeginTime and EndTime, shows them through FromNumToTime and stores them back
''' through FromTimeToNum, and copies and transmits this table after its reference weight.
''' </summary>
Public Class ScaleTimes
    Inherits SolnoLio.cPlatinumTable
#Region "structures"
    'table id=0x88, revision is 1
    Private Structure ScaleTimes_Struct
        Dim Begin_time As Short
        Dim End_time As Short
    End Structure

#End Region

    Private scale_times As ScaleTimes_Struct


    Public Property BeginTime() As Short
        Get
            Return scale_times.Begin_time
        End Get
        Set(ByVal value As Short)
            scale_times.Begin_time = value
        End Set
    End Property

    Public Property EndTime() As Short
        Get
            Return scale_times.End_time
        End Get
        Set(ByVal value As Short)
            scale_times.End_time = value
        End Set
    End Property

    Public Sub New()
        m_intTableCommandID = 136
        Me._ShowColumnsHeader = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Any other version leaves both conv_buf and the structure untouched.
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub

#Region "Convert"
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim element_to_convert As Integer = 1

        Try
            DalnoMex.Utilities.ElementConverter(conv_buf, scale_times.Begin_time, data_direction, element_to_convert, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, scale_times.End_time, data_direction, element_to_convert, IsBigEndian)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleTimes::CopyDataVer5")
        End Try

    End Sub

#End Region


End Class
