' Holds three Short range settings and moves all of them to and from conv_buf in CopyData. A
' two-row grid lets the user edit the upper and lower range, with the labels in column 0 and the
' values in column 1. ValueValidation checks each edited cell against the bounds 0 and 100 and
' otherwise restores the last accepted value kept in help_array. UpdateStruct then copies the two
' grid values into the structure. Count travels through CopyData but is neither shown nor edited.
Imports DalnoMex
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class SystemParameter
    Inherits SolnoLio.cRSC2Table

    Public Structure SysPar_Struct
        Dim UpperRange As Short
        Dim LowerRange As Short
        Dim Count As Short
    End Structure

    Dim m_objSysPar As SysPar_Struct

    Sub New()
        MyBase.New()
        m_intTableCommandID = 13
        _ShowColumnsHeader = False
    End Sub

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Three calls from one cursor starting at 1 define the buffer layout, with UpperRange
        ' first. Both directions use this order, so it must match the structure.
        Dim index As Int32 = 1
        Utilities.ElementConverter(conv_buf, m_objSysPar.UpperRange, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysPar.LowerRange, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysPar.Count, data_direction, index, IsBigEndian)
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The value column uses a whole-number format, and the row labels in column 0 cannot be
        ' edited.
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 250

        Return True
    End Function

    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' There are only two rows, so Count has no place in the grid.
        m_intTableTotalRows = 2
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try

            ' Row 0 is the upper range and row 1 the lower range. UpdateStruct reads back from the
            ' same positions.
            dg_table.AddData(Language.Item("RSC2_UpperRange"), 0, 0)
            dg_table.AddData(Language.Item("RSC2_LowerRange"), 1, 0)

            dg_table.AddData(m_objSysPar.UpperRange, 0, 1)
            dg_table.AddData(m_objSysPar.LowerRange, 1, 1)
            UpdateHelpArray(dg_table)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sys Par:UpdateDataGridVer2")
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim thedate As New Date
        Try
            ' Each cell is an Object converted implicitly to Short. Text that is not a number
            ' throws, so a failing LowerRange leaves UpperRange already stored.
            m_objSysPar.UpperRange = dg_table(0, 1)
            m_objSysPar.LowerRange = dg_table(1, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sys Par::UpdateStruct")
        End Try

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        Dim minValue As Object = 0
        Dim maxValue As Object = 100

        Dim value As Object = dg_table(row_num, col_num)
        Try

            ' An emptied cell is not treated as an error: it quietly gets back its last accepted
            ' value.
            If dg_table(row_num, col_num).ToString = "" Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            maxValue = 100
            minValue = 0
            ' Example: typing 150 fails the check, shows PP_Message5 with the bounds 0 and 100,
            ' and restores the previous value. A value that passes is written back and also stored
            ' in help_array as the new fallback.
            If Utilities.CheckMinMaxValue(value, minValue, maxValue) Then
                dg_table(row_num, col_num) = value

                help_array(row_num, col_num) = dg_table(row_num, col_num)
            Else
                Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), minValue, maxValue)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sys PAr::ValueValidationVer1")
        End Try
    End Sub


End Class
