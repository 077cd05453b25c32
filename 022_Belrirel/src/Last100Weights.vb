' Keeps the last 100 weight readings for each of four scales and shows them newest-first in a
' read-only grid. CopyData unpacks 400 Short values from conv_buf, one scale after another.
' SetRowsAndColsNum sizes the grid from the WeightPointer counts and the ScaleGeneralSetting mode.
' UpdateDataGridVer1 then treats each scale's 100 slots as a ring with its pointer as the fill
' position, and lists slots from the pointer back to slot 0, then from slot 99 down.
' InitializeTable must supply both related objects first, because every later step reads them
' without a null check; editing and validation do nothing.
Imports System.Runtime.InteropServices
Imports DalnoMex

Public Class Last100Weights
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Indexed (scale, slot): four scales of 100 slots each. CopyDataVer1 fills it and
    ''' UpdateDataGridVer1 reads it, dividing each Short by 1000 for display.
    ''' </summary>
    Private weights(3, 99) As Short
    ''' <summary>
    ''' Gives the count or static mode, which picks the column layout, the header keys and the
    ''' display branch; stays Nothing unless InitializeTable finds a ScaleGeneralSetting among the
    ''' related objects.
    ''' </summary>
    Private m_objScaleMode As ScaleGeneralSetting
    ''' <summary>
    ''' Per-scale count of recorded weights, read with an index. UpdateDataGridVer1 writes a reduced
    ''' value (1 to 100) back into it for any count above 100, so showing the table changes it in
    ''' place.
    ''' </summary>
    Private m_objWeightPointer As WeightPointer

    ''' <summary>
    ''' Per-scale marker that the ring has wrapped. It is written only when a pointer exceeds 100
    ''' and is never reset here, so it keeps any value from an earlier call. A nonzero value turns
    ''' on the second, wrap-around pass in UpdateDataGridVer1.
    ''' </summary>
    Private new_weight_pointer(3) As Integer

    '------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        m_intTableCommandID = 99
        _ShowColumnsHeader = True
        m_intRecordSize = 2
    End Sub 'New

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name. If two share a type, the later one
        ' wins; if one is missing, its field stays Nothing.
        For item = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(item).GetType().Name
                Case "ScaleGeneralSetting"
                    m_objScaleMode = _RelatedObjects(item)
                Case "WeightPointer"
                    m_objWeightPointer = _RelatedObjects(item)
            End Select
        Next item
    End Sub 'InitialseTable

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Captures the mode at copy time, so UpdateVariables later returns the mode as it was at
        ' this copy; this throws if no ScaleGeneralSetting was supplied.
        m_enumScaleMode = m_objScaleMode.ScaleMode

        ' Only version 1 has a layout here; other versions leave weights unchanged.
        If Me.Table_Version = 1 Then
            ' Version 1.
            CopyDataVer1(data_direction)
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim j As Integer
        ' One buffer position, starting at 1, is shared by all four loops and never reset between
        ' them. The scales must therefore stay in order 0 to 3, with 100 entries each, to line up
        ' with the buffer.
        Dim i As Integer = 1

        Try
            ' Copy the weights, first scale.
            For j = 0 To 99
                Utilities.ElementConverter(conv_buf, weights(0, j), data_direction, i, Me.IsBigEndian)
            Next j

            ' Copy the weights, second scale.
            For j = 0 To 99
                Utilities.ElementConverter(conv_buf, weights(1, j), data_direction, i, Me.IsBigEndian)
            Next j

            ' Copy the weights, third scale.
            For j = 0 To 99
                Utilities.ElementConverter(conv_buf, weights(2, j), data_direction, i, Me.IsBigEndian)
            Next j

            ' Copy the weights, forth scale.
            For j = 0 To 99
                Utilities.ElementConverter(conv_buf, weights(3, j), data_direction, i, Me.IsBigEndian)
            Next j

        Catch ex As Exception
            ' Errors are shown, not rethrown, so entries converted before a failure stay as
            ' converted.
            MessageBox.Show(ex.Message, "Last100Weights::CopyDataVer1")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            ' m_intTableTotalRows comes from SetRowsAndColsNum, which must run first. Zero means
            ' no shown scale has a recorded weight, so the user is told and the grid is not shown.
            If m_intTableTotalRows = 0 Then
                MessageBox.Show(Language("PPE_No_Weights"), Me.TableCaption, MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information)
                Return False
            End If

            Return DisplayDataGridVer1(dg_display)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Last100Weights::DisplayDataGrid")
            Return False
        End Try

    End Function

    '------------------------------------------------------------------------------------------------------------------------
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim k As Integer

        ' Count mode has 6 columns, which gives keys PPE_Scale_Last1 to PPE_Scale_Last6; static
        ' mode has 4, which gives PPE_Scale_LastM0 to PPE_Scale_LastM3.
        For k = 0 To Me.TableTotalColumns - 1
            dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
            If m_objScaleMode.ScaleMode = ScaleMode.Scale_Count_Mode Then
                dg_display.TheDataGrid.Columns(k).HeaderText = Language("PPE_Scale_Last" & (k + 1))
            Else
                dg_display.TheDataGrid.Columns(k).HeaderText = Language("PPE_Scale_LastM" & k)
            End If
        Next k

        ' The whole grid is read-only, which fits the empty UpdateStruct and ValueValidation
        ' below.
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()
        ' The pointers are read as they stand now. UpdateDataGridVer1 rewrites any pointer above
        ' 100 to 1..100, so this must run before it to size a wrapped scale at the full 100 rows.
        If Me.Table_Version = 1 Then
            ' Rows equal the largest pointer among the scales shown, capped at 100: pointers 37,
            ' 250, 0 and 5 give 250, capped to 100. Count mode uses all four scales, static mode
            ' only scales 0 and 1.
            If m_objScaleMode.ScaleMode = ScaleMode.Scale_Count_Mode Then
                ' Set the new number of columns.
                m_intTableTotalColumns = 6
                ' Set the total number of rows to display to be the max weight pointer.
                m_intTableTotalRows = System.Math.Max(System.Math.Max(m_objWeightPointer(0), m_objWeightPointer(1)), _
                                            System.Math.Max(m_objWeightPointer(2), m_objWeightPointer(3)))
                If m_intTableTotalRows > 100 Then
                    m_intTableTotalRows = 100
                End If
            Else
                m_intTableTotalColumns = 4
                m_intTableTotalRows = System.Math.Max(m_objWeightPointer(0), m_objWeightPointer(1))
                If m_intTableTotalRows > 100 Then
                    m_intTableTotalRows = 100
                End If
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim last_weight_pointer As Integer
        Dim last_index As Integer
        Dim switch As Integer

        Try
            ' Count mode writes six columns: 0 is the row number, 1 and 2 are scales 0 and 1, 3 is
            ' the row number again, 4 and 5 are scales 2 and 3. Static mode writes four: 0 is the
            ' row number, 1 is scale 0, 2 is the row number, 3 is scale 1.
            If m_objScaleMode.ScaleMode = ScaleMode.Scale_Count_Mode Then
                ' Count mode
                For switch = 0 To 1
                    ' A pointer above 100 means the ring has wrapped. For 250, new_weight_pointer
                    ' becomes 100 - 50 = 50, and the pointer below becomes ((250 - 1) Mod 100) + 1
                    ' = 50.
                    If m_objWeightPointer(switch) > 100 Then
                        new_weight_pointer(switch) = 100 - (m_objWeightPointer(switch) Mod 100)
                    End If
                    If m_objWeightPointer(switch) > 100 Then
                        ' The reduced pointer is assigned back through m_objWeightPointer rather
                        ' than kept in a local. A wrapped multiple of 100 becomes 100.
                        m_objWeightPointer(switch) = ((m_objWeightPointer(switch) - 1) Mod 100) + 1
                    End If

                    ' First pass, newest first: with pointer 50, rows 0 to 49 get slots 49 down to
                    ' 0. The For bound is evaluated once, so decrementing last_index inside the
                    ' loop changes only the slot read, not the number of rows. A pointer of 0
                    ' writes nothing.
                    last_index = m_objWeightPointer(switch) - 1
                    For i = 0 To last_index
                        dg_table.Data(i, 0) = (i + 1)
                        ' Row 0 holds the newest reading, so its number cell is replaced by a
                        ' label; writing it again on each pass gives the same result.
                        dg_table.Data(0, 0) = "1 (" + Language("PPE_Scale_Last0") + ")"
                        ' With weight_unit 0, the raw value divided by 1000 is stored (1234
                        ' becomes 1.234). Otherwise WeightToViewNoFormat converts it and it is
                        ' shown with three decimals.
                        If weight_unit = 0 Then
                            dg_table.Data(i, (switch + 1)) = (weights(switch, last_index) / 1000)
                        Else
                            dg_table.Data(i, (switch + 1)) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(switch, last_index) / 1000))
                        End If
                        last_index = last_index - 1
                    Next i

                    ' Second pass, for a wrapped ring: with pointer 50, rows 50 to 99 get slots 99
                    ' down to 50, the older readings. A pointer of 100 makes this loop empty.
                    last_weight_pointer = 99
                    If new_weight_pointer(switch) <> 0 Then
                        For i = m_objWeightPointer(switch) To 99
                            dg_table.Data(i, 0) = (i + 1)
                            If weight_unit = 0 Then
                                dg_table.Data(i, (switch + 1)) = (weights(switch, last_weight_pointer) / 1000)
                            Else
                                dg_table.Data(i, (switch + 1)) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(switch, last_weight_pointer) / 1000))
                            End If
                            last_weight_pointer = last_weight_pointer - 1
                        Next i
                    End If
                Next switch

                ' The same two passes run for scales 2 and 3, shifted two columns right, so the
                ' second half of the grid has its own row-number column 3.
                For switch = 2 To 3
                    If m_objWeightPointer(switch) > 100 Then
                        new_weight_pointer(switch) = 100 - (m_objWeightPointer(switch) Mod 100)
                    End If
                    If m_objWeightPointer(switch) > 100 Then
                        m_objWeightPointer(switch) = ((m_objWeightPointer(switch) - 1) Mod 100) + 1
                    End If

                    last_index = m_objWeightPointer(switch) - 1
                    For i = 0 To last_index
                        dg_table.Data(0, 3) = "(1) " + Language("PPE_Scale_Last0")
                        dg_table.Data(i, 3) = (i + 1)
                        If weight_unit = 0 Then
                            dg_table.Data(i, (switch + 2)) = (weights(switch, last_index) / 1000)
                        Else
                            dg_table.Data(i, (switch + 2)) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(switch, last_index) / 1000))
                        End If
                        last_index = last_index - 1
                    Next i

                    last_weight_pointer = 99
                    If new_weight_pointer(switch) <> 0 Then

                        For i = m_objWeightPointer(switch) To 99
                            dg_table.Data(i, 3) = (i + 1)
                            If weight_unit = 0 Then
                                dg_table.Data(i, (switch + 2)) = (weights(switch, last_weight_pointer) / 1000)
                            Else
                                dg_table.Data(i, (switch + 2)) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(switch, last_weight_pointer) / 1000))
                            End If

                            last_weight_pointer = last_weight_pointer - 1
                        Next i
                    End If
                Next switch
            Else
                ' Static mode.
                If m_objWeightPointer(0) > 100 Then
                    new_weight_pointer(0) = 100 - (m_objWeightPointer(0) Mod 100)
                End If
                If m_objWeightPointer(0) > 100 Then
                    m_objWeightPointer(0) = ((m_objWeightPointer(0) - 1) Mod 100) + 1
                End If

                ' Static mode unpacks the ring for scale 0 into columns 0 and 1, then for scale 1
                ' into columns 2 and 3; scales 2 and 3 are not shown.
                last_index = m_objWeightPointer(0) - 1
                For i = 0 To last_index
                    dg_table.Data(i, 0) = (i + 1)
                    dg_table.Data(0, 0) = "(1) " + Language("PPE_Scale_Last0")
                    If weight_unit = 0 Then
                        dg_table.Data(i, 1) = (weights(0, last_index) / 1000)
                    Else
                        dg_table.Data(i, 1) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(0, last_index) / 1000))
                    End If
                    last_index = last_index - 1
                Next i

                ' Convert the unpacked weight to the view format.
                last_weight_pointer = 99
                If new_weight_pointer(0) <> 0 Then
                    For i = m_objWeightPointer(0) To 99
                        dg_table.Data(i, 0) = (i + 1)
                        If weight_unit = 0 Then
                            dg_table.Data(i, 1) = (weights(0, last_weight_pointer) / 1000)
                        Else
                            dg_table.Data(i, 1) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(0, last_weight_pointer) / 1000))
                        End If

                        last_weight_pointer = last_weight_pointer - 1
                    Next i

                End If

                If m_objWeightPointer(1) > 100 Then
                    new_weight_pointer(1) = 100 - (m_objWeightPointer(1) Mod 100)
                End If
                If m_objWeightPointer(1) > 100 Then
                    m_objWeightPointer(1) = ((m_objWeightPointer(1) - 1) Mod 100) + 1
                End If

                last_index = m_objWeightPointer(1) - 1
                For i = 0 To last_index
                    dg_table.Data(i, 2) = (i + 1)
                    dg_table.Data(0, 2) = "(1) " + Language("PPE_Scale_Last0")
                    If weight_unit = 0 Then
                        dg_table.Data(i, 3) = (weights(1, last_index) / 1000)
                    Else
                        dg_table.Data(i, 3) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(1, last_index) / 1000))
                    End If
                    last_index = last_index - 1
                Next i

                last_weight_pointer = 99
                If new_weight_pointer(1) <> 0 Then
                    For i = m_objWeightPointer(1) To 99
                        dg_table.Data(i, 2) = (i + 1)

                        If weight_unit = 0 Then
                            dg_table.Data(i, 3) = (weights(1, last_weight_pointer) / 1000)
                        Else
                            dg_table.Data(i, 3) = String.Format("{0:0.000}", WeightToViewNoFormat(weights(1, last_weight_pointer) / 1000))
                        End If

                        last_weight_pointer = last_weight_pointer - 1
                    Next i

                End If
            End If
        Catch ex As Exception
            ' Failures, such as a missing WeightPointer, are reported here; rows already written
            ' stay in dg_table, and any pointer already reduced stays reduced.
            MessageBox.Show(ex.Message, "Last100Weights::UpdateDataGridVer1")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                                        Optional ByRef AbortTransmit As Boolean = False)
    End Sub 'UpdateStruct

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub 'ValueValidation

    '------------------------------------------------------------------------------------------------------------------------
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        ' Returns the mode captured by the last CopyData, not a fresh read of ScaleGeneralSetting.
        param = m_enumScaleMode
    End Sub

End Class 'Last100Weights
