''' <summary>
''' Create Platinum Pro Table From Rotem Table 
''' </summary>
Public Class cPlatinumTableCreator
    Inherits cPlatinumProTable


    Public Sub New()
        ' TableCmd returns this placeholder only while no active object is set. Once one is set,
        ' the active table's command is reported instead.
        m_intTableCommandID = DUMMY_COMMAND_ID
    End Sub


    ''' <summary>
    ''' obtain requested table from TabelsManager
    ''' </summary>
    Public Overrides Function ReadRelatedTables() As Boolean
        ' Calls on this instance that also lock on it are serialized. The actual read is done by
        ' the active table.
        SyncLock Me
            Return CType(m_objActiveObject, SolnoLio.cTable).ReadRelatedTables
        End SyncLock
    End Function

    Public Overrides Property RelatedObjects() As List(Of Object)
        Get
            ' Requires m_objActiveObject to be set. With none, both get and set fail on member
            ' access because there is no target.
            Return DirectCast(m_objActiveObject, SolnoLio.cTable).RelatedObjects
        End Get
        Set(value As List(Of Object))
            DirectCast(m_objActiveObject, SolnoLio.cTable).RelatedObjects = value
        End Set
    End Property


    Public Overrides Property TableCmd() As Short
        Get
            If m_objActiveObject Is Nothing Then
                Return m_intTableCommandID
            Else
                Return DirectCast(m_objActiveObject, SolnoLio.cTable).TableCmd
            End If
        End Get
        Set(value As Short)
            ' The value is always stored locally. It is forwarded only when an active table exists
            ' and holds a different command, so an unchanged command is not rewritten.
            m_intTableCommandID = value
            If m_objActiveObject IsNot Nothing AndAlso Not DirectCast(m_objActiveObject, SolnoLio.cTable).TableCmd = value Then
                DirectCast(m_objActiveObject, SolnoLio.cTable).TableCmd = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property ReadTableSizeFromController() As Boolean
        Get
            ' Without an active table, the flag reported is this instance's own
            ' m_boolReadTableSizeFromController.
            If m_objActiveObject Is Nothing Then
                Return m_boolReadTableSizeFromController
            Else
                Return DirectCast(m_objActiveObject, SolnoLio.cTable).ReadTableSizeFromController
            End If
        End Get
    End Property

    ''' <summary>
    ''' table size in byte 
    ''' </summary>
    Public Overrides Property TableSize() As Integer
        Get
            If m_objActiveObject Is Nothing Then
                Return m_intTotalTableDataSize
            Else
                Return DirectCast(m_objActiveObject, SolnoLio.cTable).TableSize
            End If
        End Get
        Set(value As Integer)
            ' The byte size is always kept locally. The row count is derived here only when there
            ' is no active table.
            m_intTotalTableDataSize = value
            If m_objActiveObject IsNot Nothing Then
                DirectCast(m_objActiveObject, SolnoLio.cTable).TableSize = value
            Else
                'this table reads table size from controller
                If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                    ' CInt rounds the quotient half to even. For example, 120 bytes with 12-byte
                    ' records gives 10 rows, 126/12 = 10.5 also gives 10, and 130/12 = 10.83 gives
                    ' 11.
                    m_intTableTotalRows = CInt(m_intTotalTableDataSize / m_intRecordSize)
                End If
            End If
        End Set
    End Property


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        ' Adds nothing to the base initialization. It does not set or initialize the active table.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub


    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean
        ' Both ReadData overloads forward to the active table, so the read outcome and the Boolean
        ' result are entirely the active table's.
        Return DirectCast(m_objActiveObject, SolnoLio.cTable).ReadData(Primary, offset)
    End Function

    Public Overrides Function ReadData(Primary As Byte, bytes_to_read As UShort, offset As UShort) As Boolean
        Return DirectCast(m_objActiveObject, SolnoLio.cTable).ReadData(Primary, bytes_to_read, offset)
    End Function

    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As DalnoMex.datagridTable)
        ' Needs only the cTable view of the active object, like the read and transmit calls.
        DirectCast(m_objActiveObject, SolnoLio.cTable).AddRowsAndColumnsToDatatable(dg_table)
    End Sub

    ''' <summary>
    ''' adding data to datagridtable 
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' This and the other grid and structure calls cast to cEmptyTable, a narrower target than
        ' cTable. DirectCast throws if the active table is not of that type.
        DirectCast(m_objActiveObject, SolnoLio.cEmptyTable).ConvertDataFromStructureToDataTable(dg_table)
    End Sub

    ''' <summary>
    ''' take care the data type that store in the structure
    ''' </summary>
    ''' <param name="data_direction"></param>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        DirectCast(m_objActiveObject, SolnoLio.cEmptyTable).CopyData(data_direction)
    End Sub

    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
        Return DirectCast(m_objActiveObject, SolnoLio.cTable).TransmitData(Primery, offset)
    End Function

    ''' <summary>
    ''' The parameter named m_intTotalTableDataSize hides the field of the same name, so the
    ''' caller's argument is forwarded, not this instance's stored size.
    ''' </summary>
    Public Overrides Function TransmitData(ByRef conv_buf() As Byte, Primery As Byte, Table_Type As Byte, Table_Version As DalnoMex.TableVersion, m_intTotalTableDataSize As UShort, offset As UShort, Request As Byte) As Boolean
        Return DirectCast(m_objActiveObject, SolnoLio.cTable).TransmitData(conv_buf, Primery,
                 Table_Type, Table_Version, m_intTotalTableDataSize,
                offset, Request)
    End Function


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' The result of grid formatting is whatever the active table returns.
        Return DirectCast(m_objActiveObject, SolnoLio.cEmptyTable).PrepareGridForDisplay(dg_display)
    End Function

    ''' <summary>
    ''' set datagrid table size 
    ''' rows and columns 
    ''' no need part -> actual size
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        ' Row and column counts are set on the active table, not on this wrapper's own fields.
        DirectCast(m_objActiveObject, SolnoLio.cEmptyTable).SetRowsAndColsNum()
    End Sub

    ''' <summary>
    '''insert data from datagridtable to the structure
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' AbortTransmit is passed ByRef, so a value set by the active table reaches this method's
        ' caller.
        DirectCast(m_objActiveObject, SolnoLio.cEmptyTable).UpdateStruct(dg_table, dg_display, AbortTransmit)
    End Sub

End Class
