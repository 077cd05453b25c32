' Reads the size of a requested table. The byte-array ReadData overload and the three-argument
' overload report success without reading anything. The two-argument overload returns the base
' GetCommandSize result. CopyData moves the size between conv_buf and RequestedTableSize.
Imports DalnoMex
Public Class cCommandSize
    Inherits cEmptyTable

    Private m_intRequestedTableSize As Int32

    Public Sub New()
        ' Every instance starts with a record size of 4 and table Version_2.
        m_intRecordSize = 4
        m_enumTableVersion = TableVersion.Version_2
    End Sub

    Public ReadOnly Property RequestedTableSize As Int32
        Get
            Return m_intRequestedTableSize
        End Get
    End Property
    Private m_boolLog As Boolean = False
    Public Property Log() As Boolean
        Get
            Return m_boolLog
        End Get
        Set(value As Boolean)
            m_boolLog = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' This runs after the base initialization, so the 4-byte data size replaces whatever the
        ' base set.
        m_intTotalTableDataSize = 4
    End Sub
    Public Overrides Function ReadData(ByRef buffer As Byte(), Primary As Byte, TableCommand As Byte, TableSize As UInt16, Offset As UInt16, TableVersion As TableVersion) As Boolean
        Return True
    End Function
    Public Overrides Function ReadData(Primary As Byte, offset As UInt16) As Boolean
        Return MyBase.GetCommandSize
    End Function

    Public Overrides Function ReadData(Primary As Byte, bytes_to_read As UInt16, offset As UInt16) As Boolean
        Return True
    End Function

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        '' Byte 0 - Request type. ( Command number)
        '' Byte 1 - Table number.
        Dim cur_ptr = 1

        ' Conversion begins at conv_buf index 1, and index 0 is left untouched.
        ElementConverterA(conv_buf, m_intRequestedTableSize, data_direction, cur_ptr)


    End Sub

End Class
