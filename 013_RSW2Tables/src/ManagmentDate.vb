' Holds a four-byte date record (day, month, two-digit year, day of week) for command ID 19 and
' moves it through conv_buf when the table version is 1. It has no grid layout of its own.
' ManagmentTime reads and writes its properties, then calls its CopyData and TransmitData. Each
' property reads or writes one field of Date_Handler.
Imports DalnoMex
Imports SolnoLio

Public Class ManagmentDate
    Inherits cRSW2Table
    Private Date_Handler As RSW2_Tables.Date_Struct

    Public Sub New()
        m_intTableCommandID = 19
    End Sub

#Region " Interface for handeling the Date_Structur "
    Public ReadOnly Property Item() As Date_Struct
        Get

            Return Date_Handler
        End Get
    End Property

    Public Property MM() As Byte
        Get
            Return (Date_Handler.MM)
        End Get

        Set(ByVal value As Byte)
            Date_Handler.MM = value
        End Set
    End Property

    Public Property dd() As Byte
        Get
            Return (Date_Handler.dd)

        End Get

        Set(ByVal value As Byte)
            Date_Handler.dd = value

        End Set
    End Property

    Public Property yy() As Byte
        Get
            Return (Date_Handler.yy)
        End Get
        Set(ByVal value As Byte)
            Date_Handler.yy = value
        End Set
    End Property

    Public Property Day_Of_Week() As Byte
        Get
            Return (Date_Handler.Day_Of_Week)
        End Get
        Set(ByVal value As Byte)
            Date_Handler.Day_Of_Week = value
        End Set
    End Property

    Public ReadOnly Property Version() As Byte
        Get
            ' Exposes the base Table_Version so callers can see which layout is active.
            Return (Table_Version)
        End Get
    End Property

#End Region

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 is converted; for other versions the fields are neither packed nor
        ' unpacked.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            ' Positions 1 to 4 are day, month, year and day of week, in that order. A conversion
            ' error shows a message box and skips the remaining fields.
            ElementConverter(conv_buf, Date_Handler.dd, data_direction, 1, IsBigEndian)
            ElementConverter(conv_buf, Date_Handler.MM, data_direction, 2, IsBigEndian)
            ElementConverter(conv_buf, Date_Handler.yy, data_direction, 3, IsBigEndian)
            ElementConverter(conv_buf, Date_Handler.Day_Of_Week, data_direction, 4, IsBigEndian)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "time::CopyDataVer1")
        End Try

    End Sub


End Class
