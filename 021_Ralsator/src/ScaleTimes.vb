' Holds the begin and end times of scaling as two Short values in a struct, with properties that
' read and write the struct directly. Only table version 5 is packed into conv_buf. The grid
' members are empty, so the sexed settings table edits these times and triggers their
' transmission.
#Region "Option Statements"

Option Explicit On
Option Strict Off

#End Region

#Region "Imports Statements"

Imports SolnoLio
Imports DalnoMex

#End Region

Public Class ScaleTimes
    Inherits cTable
    'From here start code that compines to any table
#Region "Variables Deceleration"

    ''' <summary>
    ''' The struct is held by value inside this object, so the properties change this copy directly.
    ''' </summary>
    Private scale_times As ScaleTimes_Struct

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 135
        _ShowColumnsHeader = True

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Holds the numeric form produced by fromTimeToNum; no range is checked here.
    ''' </summary>
    Public Property BeginTime As Short
        Get
            BeginTime = scale_times.Begin_time
        End Get
        Set(Value As Short)
            scale_times.Begin_time = Value
        End Set
    End Property

    Public Property EndTime As Short
        Get
            EndTime = scale_times.End_time
        End Get
        Set(Value As Short)
            scale_times.End_time = Value
        End Set
    End Property

#End Region


    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Any version other than 5 copies nothing.
        Select Case Table_Version
            Case 5
                CopyDataVer5(data_direction)
        End Select
    End Sub

#Region "CopyData"
    Private Sub CopyDataVer5(data_direction As DataDirection)
        Try
            ElementConverter(conv_buf, scale_times.Begin_time, data_direction, 1)
            ' Each Short takes two bytes, so the times are placed at positions 1 and 3.
            ElementConverter(conv_buf, scale_times.End_time, data_direction, 3)
        Catch ex As Exception
            ' The error is shown rather than thrown, so the caller goes on as if the copy
            ' succeeded.
            MessageBox.Show(ex.Message, "ScaleTimes::CopyDataVer5")
        End Try

    End Sub

#End Region

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    'From here code that is not generic

End Class
