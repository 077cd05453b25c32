' Holds one flock date record: day, month, two-digit year and day of week. CopyData converts it to
' or from the byte buffer in that field order. The properties expose the fields; FeedInventory
' reads Year, Month and Day to build its current date. The grid overrides do nothing, and
' PrepareGridForDisplay returns True, so the table shows no rows of its own.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class WeekOfFlock
    Inherits cTable

    ''' <summary>
    ''' Holds the four byte fields that the properties read and write.
    ''' </summary>
    Private week_of_flock As WeekOfFlock_Struct

    Public Property Day As Byte
        Get
            Return week_of_flock.dd
        End Get
        Set(ByVal value As Byte)
            week_of_flock.dd = value
        End Set
    End Property
    Public Property Month As Byte
        Get
            Return week_of_flock.MM
        End Get
        Set(ByVal value As Byte)
            week_of_flock.MM = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the same field as Day.
    ''' </summary>
    Public Property dd As Byte
        Get
            Return week_of_flock.dd
        End Get
        Set(ByVal value As Byte)
            week_of_flock.dd = value
        End Set
    End Property
    Public Property Year As Byte
        Get
            Return week_of_flock.yy
        End Get
        Set(ByVal value As Byte)
            week_of_flock.yy = value
        End Set
    End Property
    Public Property DayOfWeek As Byte
        Get
            Return week_of_flock.Day_Of_Week
        End Get
        Set(ByVal value As Byte)
            week_of_flock.Day_Of_Week = value
        End Set
    End Property

    ''' <summary>
    ''' Only the command ID and header flag are set; the base constructor runs implicitly.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 93
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The cursor starts at 1 and is passed to each conversion in the order dd, MM, yy,
    ''' Day_Of_Week. Changing that order changes which buffer byte each field takes.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)

        Dim i As Integer

        Try
            i = 1
            Utilities.ElementConverter(conv_buf, week_of_flock.dd, data_direction, i, IsBigEndian)
            Utilities.ElementConverter(conv_buf, week_of_flock.MM, data_direction, i, IsBigEndian)
            Utilities.ElementConverter(conv_buf, week_of_flock.yy, data_direction, i, IsBigEndian)
            Utilities.ElementConverter(conv_buf, week_of_flock.Day_Of_Week, data_direction, i, IsBigEndian)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "EggsCollection::CopyDataVer1")
        End Try
    End Sub

    ''' <summary>
    ''' True reports success even though no grid columns are set up.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    ''' <summary>
    ''' No rows are produced, and edits to the grid are neither written back nor validated.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
