' Defines the stir fan table (command ID 104, with an empty table name), which moves its four
' struct fields between m_structSetStirFan and the shared conv_buf in the layout for table version
' 2. The grid, update and validation overrides have no body, so this class only supplies the data
' layout for the record.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMexEx
Imports SolnoLio
Imports ZalviNo
Imports VelvonoDeclarations

Public Class Sys_StirFan : Inherits cTable
    Public m_structSetStirFan As Sys_StirFan_Struct

    Public Sub New()
        m_intTableCommandID = 104
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Dispatch on Table_Version; any version except 2 skips the copy, so the struct and buffer
        ' are left as they were.
        Select Case Me.Table_Version
            Case 2
                CopyDataVer2(data_direction)

        End Select
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        '/////////////////////////////////////////////////
        Dim data_index As Integer
        '/////////////////////////////////////////////////
        data_index = 1
        ' Call order sets the buffer layout: the flag first, then a Dummy slot, then Stir_Dev and
        ' stir_Duration, all sharing one data_index that starts at 1.
        ElementConverterA(conv_buf, m_structSetStirFan.StirFlag, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSetStirFan.Dummy, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSetStirFan.Stir_Dev, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSetStirFan.stir_Duration, data_direction, data_index)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
                                      ByRef dg_display As datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer,
                                         ByVal col_num As Integer,
                                         ByRef dg_table As datagridTable)

    End Sub


End Class
