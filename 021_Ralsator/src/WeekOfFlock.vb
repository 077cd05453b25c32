' Holds the flock's current date as day, month, year and day of week, read from the controller
' buffer. Its grid overrides are empty, and FeedInventory builds its current date from yy, MM and
' dd, taking yy as years after 2000.
Option Explicit On

Imports SolnoLio
Imports DalnoMex

Public Class WeekOfFlock
    Inherits cTable

    Private week_of_flock As WeekOfFlock_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 92
        _ShowColumnsHeader = True

    End Sub

    Public ReadOnly Property Version() As Byte
        Get
            Version = CByte(MyBase.Table_Version)
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only the low six bits of Table_Version are tested, so version 65 gives 65 And 63 = 1 and
        ' copies, while 64 gives 0 and copies nothing.
        If (MyBase.Table_Version And 63) >= 1 Then
            Me.CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Fields sit at fixed buffer positions 1 to 4 in the order day, month, year, day of week. A
    ''' conversion error shows a message and leaves the later fields unconverted.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            ElementConverter(conv_buf, week_of_flock.dd, data_direction, 1)
            ElementConverter(conv_buf, week_of_flock.MM, data_direction, 2)
            ElementConverter(conv_buf, week_of_flock.yy, data_direction, 3)
            ElementConverter(conv_buf, week_of_flock.Day_Of_Week, data_direction, 4)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EggsCollection::CopyDataVer1")
        End Try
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

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    ''' <summary>
    ''' Returns the whole stored date structure, while the properties below read and set its single
    ''' fields.
    ''' </summary>
    Public ReadOnly Property Item() As WeekOfFlock_Struct
        Get
            Return week_of_flock
        End Get
    End Property

    Public Property MM() As Byte
        Get
            Return week_of_flock.MM
        End Get
        Set(ByVal value As Byte)
            week_of_flock.MM = value
        End Set
    End Property
    Public Property dd() As Byte
        Get
            Return week_of_flock.dd
        End Get
        Set(ByVal value As Byte)
            week_of_flock.dd = value
        End Set
    End Property
    Public Property yy() As Byte
        Get
            Return week_of_flock.yy
        End Get
        Set(ByVal value As Byte)
            week_of_flock.yy = value
        End Set
    End Property
    Public Property Day_Of_Week() As Byte
        Get
            Return week_of_flock.Day_Of_Week
        End Get
        Set(ByVal value As Byte)
            week_of_flock.Day_Of_Week = value
        End Set
    End Property
End Class
