' Keeps a one-byte flag for table command 121. UpdateStruct sets it to 1 without reading the grid,
' and CopyData converts it through conv_buf only under table version 1.
Imports DalnoMex
Imports SolnoLio
Public Class HotKeyFlag
    Inherits cEmptyTable

    Friend flag As Byte

    Public Sub New()
        MyBase.New()

        Me.m_intTableCommandID = 121
        Me._ShowColumnsHeader = False


    End Sub

    Public Overrides Function ReadData(Primary As Byte, offset As UInt16) As Boolean
        ' Sizes conv_buf with upper bound m_intTotalTableDataSize and reports success without
        ' converting anything.
        ReDim conv_buf(m_intTotalTableDataSize)
        Return True

    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim num_of_elements As Int32 = 1

        If Table_Version = 1 Then

            Utilities.ElementConverter(conv_buf, flag, data_direction, num_of_elements, Me.IsBigEndian)

        End If

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Me.flag = 1
    End Sub
End Class
