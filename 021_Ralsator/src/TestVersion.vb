' Holds a communication version word and a software version word and splits each into major, minor
' and revision bytes. ReadDataAndControlType records the controller ID, allocates conv_buf and
' hands both to ReadData. CopyData then unpacks the buffer into ver1 when Table_Version is 1, and
' into ver otherwise. The Ver properties choose fields with the same version test, and
' DisplayCommVersion and DisplaySoftVersion build the text that VersionsDisplay places in rows 0
' and 1 of its grid.
Imports DalnoMex
Imports SolnoLio

Public Class TestVersion
    Inherits cEmptyTable

    Private ver As TestVersion_Struct
    Private ver1 As TestVersion1_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 1
    End Sub

    Public ReadOnly Property VerCommMinor() As Byte
        Get
            ' Version 1 keeps the minor number in bits 0 to 7 of com; later versions keep it in
            ' bits 8 to 15.
            If MyBase.Table_Version = 1 Then
                Return (ver1.com And &HFF)
            Else
                Return (ver.com >> 8) And &HFF
            End If
        End Get


    End Property


    Public ReadOnly Property VerCommMajor() As Byte
        Get
            ' Version 1 takes bits 8 to 14, with &H7F dropping the top bit of that byte; later
            ' versions take bits 16 to 23. For example, com = &H030205 gives major 3, minor 2 and
            ' revision 5.
            If MyBase.Table_Version = 1 Then
                Return (ver1.com >> 8) And &H7F
            Else
                Return (ver.com >> 16) And &HFF
            End If

        End Get


    End Property

    Public ReadOnly Property VerCommRevision() As Byte
        Get
            If MyBase.Table_Version = 1 Then
                ' The version 1 layout has no revision field, so this returns 0.
                Return 0
            Else
                Return (ver.com >> 0) And &HFF
            End If
        End Get

    End Property


    ''' <summary>
    ''' Software is split the same way in both layouts: revision in bits 0 to 7, minor in bits 8 to
    ''' 15, major in bits 16 to 23.
    ''' </summary>
    Public ReadOnly Property VerSoftRevision() As Byte
        Get
            If MyBase.Table_Version = 1 Then
                Return ver1.software And &HFF
            Else
                Return ver.software And &HFF
            End If
        End Get

    End Property

    Public ReadOnly Property VerSoftMinor() As Byte
        Get
            If MyBase.Table_Version = 1 Then
                Return (ver1.software >> 8) And &HFF
            Else
                Return (ver.software >> 8) And &HFF
            End If
        End Get


    End Property


    Public ReadOnly Property VerSoftMajor() As Byte
        Get
            If MyBase.Table_Version = 1 Then
                Return (ver1.software >> 16) And &HFF
            Else
                Return (ver.software >> 16) And &HFF
            End If
        End Get

    End Property


    Public Function ReadDataAndControlType(ByVal Primery As Byte, ByVal offset As Short) As Boolean
        m_intControllerID = Primery
        ' ReDim to the upper bound m_intTotalTableDataSize gives size + 1 default-valued elements
        ' and discards the previous buffer.
        ReDim conv_buf(m_intTotalTableDataSize)

        Return ReadData(conv_buf, Primery, m_intTableCommandID, m_intTotalTableDataSize, offset, MyBase.Table_Version)
    End Function

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        Else
            CopyDataVer2(data_direction)
        End If


    End Sub

    Private Sub CopyDataVer2(data_direction As DalnoMex.DataDirection)
        ' col_index starts at 1 and the same variable goes to both calls, so where software is
        ' placed depends on ElementConverter advancing it.
        Dim col_index As Integer = 1

        Utilities.ElementConverter(conv_buf, ver.com, data_direction, col_index, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, ver.software, data_direction, col_index, MyBase.IsBigEndian)
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim col_index As Integer = 1

        Utilities.ElementConverter(conv_buf, ver1.com, data_direction, col_index, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, ver1.software, data_direction, col_index, MyBase.IsBigEndian)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Returns False without touching the grid; this table's values reach the screen through
        ' DisplayCommVersion and DisplaySoftVersion.
        Return False
    End Function

    Public Function DisplayCommVersion() As String
        Dim my_text As String = ""

        If MyBase.Table_Version = 1 Then
            ' Version 1 text is major.minor with the minor number padded to two digits: major 3
            ' and minor 2 give "3.02".
            my_text = CStr(VerCommMajor) & "." & String.Format("{0:00}", VerCommMinor)
        Else
            ' Later versions add the revision and the PP_New_Version7 caption, for example "3.02
            ' r05  " followed by that caption.
            my_text = CStr(VerCommMajor) & "." & String.Format("{0:00}", VerCommMinor) & "  r" & String.Format("{0:00}", VerCommRevision) & "  " & Language("PP_New_Version7")
        End If
        Return my_text


    End Function

    Public Function DisplaySoftVersion() As String
        ' The revision is always included, since both layouts carry it in the low byte of
        ' software.
        Return CStr(VerSoftMajor) & "." & String.Format("{0:00}", VerSoftMinor) & "  r" & String.Format("{0:00}", VerSoftRevision)


    End Function


End Class
