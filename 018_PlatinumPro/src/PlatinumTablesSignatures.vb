''' <summary>
''' Holds one signature value per table ID and requests them with command 267. InitializeTable runs
''' the base setup first, then chooses the table version from MemoryVersion: 12 to 15 gives Version1
''' and any other value gives Version2. It then sizes m_Signatures to 386 zeroed entries (indexes 0
''' to 385), so it must run before CompareSignature or CopyData. CopyData clears the first min(table
''' data size, array length) entries and fills them from conv_buf. CompareSignature matches a stored
''' signature against a newer one by table ID, and GetCurrentSigntures copies every stored signature
''' into a caller-supplied Short list after clearing it.
''' </summary>
Public Class PlatinumTablesSignatures
    Inherits SolnoLio.TablesSignatures

    Private m_listByteCach As New List(Of Short) 'for debug only
    Private m_listByteCompareCach As New List(Of Short)   'for debug only

    Public Sub New()
        MyBase.m_intTableCommandID = 267
    End Sub

    Public Function CompareSignature(TableID As Integer, LatestTableSignature As Integer) As Boolean
        Return m_Signatures(TableID) = LatestTableSignature
    End Function

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case MemoryVersion
            Case 12 To 15
                m_enumTableVersion = DalnoMex.TableVersion.Version1
            Case Else
                m_enumTableVersion = DalnoMex.TableVersion.Version2
        End Select

        ReDim m_Signatures(385)

    End Sub


    ''' <summary>
    '''   structure <-> DataTable 
    ''' </summary>
    ''' <param name="data_direction"></param>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim A As Integer = 1
        m_listByteCach.Clear()
        Dim intSignaturesCount As Integer = Math.Max(0, Math.Min(m_intTotalTableDataSize, m_Signatures.Length))
        Array.Clear(m_Signatures, 0, intSignaturesCount)
        Dim obj As Byte
        While A <= intSignaturesCount
            DalnoMex.Utilities.ElementConverterA(conv_buf, obj, CType(1, DalnoMex.DataDirection), A)
            m_Signatures(A - 2) = obj
            m_listByteCach.Add(obj)
        End While
    End Sub

    Public Sub GetCurrentSigntures(ByRef CacheList As List(Of Short))
        CacheList.Clear()
        For Each b As Integer In m_Signatures
            CacheList.Add(CShort(b))
        Next
    End Sub


End Class
