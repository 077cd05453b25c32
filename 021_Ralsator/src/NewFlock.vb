' Two one-value tables are exchanged with the controller through cTable: FlockNum (command 13)
' carries an Integer and NewFlock (command 94) carries a Byte, each behind a read-write property.
' CopyData acts only at the single table version each class knows, version 1 for FlockNum and
' version 5 for NewFlock; at any other version the value stays as it was. The value is run through
' ElementConverter at buffer element 1, in the direction given and in the controller's byte order.
' The grid overrides have no body, so no rows are built or edited.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class FlockNum
    Inherits cTable
    Private flock_num As Integer
    Public Sub New()
        m_intTableCommandID = 13
        _ShowColumnsHeader = True
    End Sub
    Public Property FlockNumber() As Integer

        Get
            Return flock_num
        End Get
        Set(ByVal value As Integer)
            flock_num = value
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            Dim elem_index As Integer

            elem_index = 1
            ' The value passes through a local and is stored back afterwards, so whatever the
            ' converter leaves in buf becomes the field; if the converter throws, the write-back
            ' is skipped and the old value stays.
            Dim buf = flock_num
            ElementConverter(conv_buf, buf, data_direction, elem_index, IsBigEndian)
            flock_num = buf

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FlockNum::CopyDataVer1")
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

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
Public Class NewFlock
    Inherits cTable
    Private new_flock As Byte
    Public Sub New()
        m_intTableCommandID = 94
        _ShowColumnsHeader = True
    End Sub
    Public Property NewFlock() As Byte

        Get
            Return new_flock
        End Get
        Set(ByVal value As Byte)
            new_flock = value
        End Set
    End Property
    Public ReadOnly Property TableVersion() As TableVersion
        Get
            Return CType(Table_Version, TableVersion)
        End Get
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Try
            Dim elem_index As Integer

            ' Resizes conv_buf to elements 0 and 1, keeping the bytes already there, so element 1
            ' exists for the single byte; a longer buffer is cut to these two.
            ReDim Preserve conv_buf(1)
            elem_index = 1
            Dim buf = new_flock
            ElementConverter(conv_buf, buf, data_direction, elem_index, IsBigEndian)
            new_flock = buf

        Catch ex As Exception
            MessageBox.Show(ex.Message, "NewFlock::CopyDataVer1")
        End Try
    End Sub

    ''' <summary>
    ''' With no body this returns False, the Boolean default, where FlockNum returns True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
