' Wraps an active table object held in m_objActiveObject and forwards reading, transmitting, data
' conversion and grid work to it. While that object is not set, TableCmd,
' ReadTableSizeFromController and TableSize fall back to this instance's own fields, starting from
' the DUMMY_COMMAND_ID set in the constructor. Every other override calls straight through and
' needs the active object to be present. The setters for TableCmd and TableSize keep the local
' field and the active object in step.
Imports DalnoMex
Imports SolnoLio
Public Class cPlatinumTableCreator
    Inherits cPlatinumTable

    Public Sub New()
        MyBase.New
        m_intTableCommandID = DUMMY_COMMAND_ID
    End Sub

    Public Overrides Function ReadRelatedTables() As Boolean

        ' Holds a lock on this wrapper while the active object reads its related tables, so
        ' callers going through the same wrapper run one at a time. None of the other forwarded
        ' calls take a lock.
        SyncLock Me

            Return m_objActiveObject.ReadRelatedTables

        End SyncLock

    End Function


    Public Overrides Property RelatedObjects() As System.Collections.Generic.List(Of Object)
        Get
            Return m_objActiveObject.RelatedObjects
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of Object))
            m_objActiveObject.RelatedObjects = value
        End Set
    End Property

    Public Overrides Property TableCmd() As Short
        Get
            If m_objActiveObject Is Nothing Then
                Return m_intTableCommandID
            End If
            Return m_objActiveObject.TableCmd
        End Get
        Set(ByVal Value As Short)
            ' The local ID is stored first in every case. The active object, if present, is
            ' written only when its own ID differs from Value.
            m_intTableCommandID = Value
            'This should not be necessary (unless m_intTableCommandID is not redefined in derived class
            If m_objActiveObject IsNot Nothing Then
                If m_objActiveObject.TableCmd <> Value Then
                    m_objActiveObject.TableCmd = Value
                End If

            End If
        End Set
    End Property

    Public Overrides ReadOnly Property ReadTableSizeFromController() As Boolean
        Get
            If m_objActiveObject Is Nothing Then
                Return m_boolReadTableSizeFromController
            End If
            Return m_objActiveObject.ReadTableSizeFromController
        End Get
    End Property

    Public Overrides Property TableSize() As Integer
        Get
            If m_objActiveObject Is Nothing Then
                Return m_intTotalTableDataSize
            Else
                Return m_objActiveObject.TableSize
            End If
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored locally in every case. When there is no active object and the
            ' size comes from the controller, the row count is derived from it below.
            m_intTotalTableDataSize = Value
            'This should not be necessary (unless TableSize is not defined in cTable
            If m_objActiveObject Is Nothing Then
                If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then
                    ' CInt rounds to the nearest integer, with ties going to even. For example,
                    ' 100 bytes over a record size of 30 gives 3.33, so 3 rows, and 105 over 30
                    ' gives 3.5, so 4 rows. The record-size check above keeps the divisor above
                    ' zero.
                    m_intTableTotalRows = CInt(m_intTotalTableDataSize / m_intRecordSize)
                End If
            Else
                m_objActiveObject.TableSize = Value
            End If
        End Set
    End Property


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub


    Public Overrides Function ReadData(Primary As Byte, offset As UInt16) As Boolean

        ' Unlike the properties above, this calls through with no null check, so m_objActiveObject
        ' must be set before any read.
        Return m_objActiveObject.ReadData(Primary, offset)

    End Function

    Public Overrides Function ReadData(Primary As Byte, bytes_to_read As UInt16, offset As UInt16) As Boolean

        Return m_objActiveObject.ReadData(Primary, bytes_to_read, offset)

    End Function

    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As datagridTable)

        m_objActiveObject.AddRowsAndColumnsToDatatable(dg_table)

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        m_objActiveObject.ConvertDataFromStructureToDataTable(dg_table)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        m_objActiveObject.CopyData(data_direction)

    End Sub
    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean

        TransmitData = m_objActiveObject.TransmitData(Primery, offset)

    End Function

    Public Overrides Function TransmitData(ByRef conv_buf() As Byte, Primery As Byte, Table_Type As Byte, Table_Version As TableVersion, m_intTotalTableDataSize As UInt16, offset As UInt16, Request As Byte) As Boolean


        TransmitData = m_objActiveObject.TransmitData(conv_buf, Primery, Table_Type, Table_Version, m_intTotalTableDataSize, offset, Request)

    End Function

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        PrepareGridForDisplay = m_objActiveObject.PrepareGridForDisplay(dg_display)

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_objActiveObject.SetRowsAndColsNum()

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_objActiveObject.UpdateStruct(dg_table, dg_display, AbortTransmit)

    End Sub
End Class
