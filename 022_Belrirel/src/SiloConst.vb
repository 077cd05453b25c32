' Holds two silo constants, unpacked in order from conv_buf for table version 6, and gives their
' zero values by index through the default Item property. It builds no grid: the display and
' editing overrides do nothing and PrepareGridForDisplay just returns True, so within this class
' the values are reachable only through Item.
Imports System.Runtime.InteropServices
Imports DalnoMex

Public Class SiloConst
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Two entries, indexes 0 and 1; Item accepts only these.
    ''' </summary>
    Private silo_const(1) As SiloConst_Struct

    '------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        m_intTableCommandID = 24
        _ShowColumnsHeader = True
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Default Public ReadOnly Property Item(ByVal i As Integer) As UInt16
        Get
            ' An index outside 0 to 1 throws and a message box reports it. The Get then ends
            ' without a Return, so the caller receives 0.
            Try
                Return silo_const(i).zero
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try
        End Get
    End Property

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Other versions leave the stored constants untouched.
        If Me.Table_Version = 6 Then
            ' Version 6.
            CopyDataVer6(data_direction)
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
        ' Silo 0 is converted before silo 1, and both share one buffer position starting at 1. Any
        ' failure is swallowed without notice and leaves the remaining value as it was.
        Try
            Dim i As Integer = 1

            ' Convert the silos constant and store them in the structure.
            Utilities.ElementConverter(conv_buf, silo_const(0).zero, data_direction, i, Me.IsBigEndian)
            Utilities.ElementConverter(conv_buf, silo_const(1).zero, data_direction, i, Me.IsBigEndian)
        Catch ex As Exception
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True
    End Function

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

End Class
