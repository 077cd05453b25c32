' Extends the base temperature curve table with optional variable heater rows. InitializeTable
' picks up a related Sys_VariabletHeaters object. When that object exists and vent mode is Summer,
' rows 12 to 14 are added, labelled, validated and written back into its structure. TransmitData
' sends the base table first, then the heater table, and returns False on the first failure. Every
' override repeats the same presence and Summer test, so the row count from SetRowsAndColsNum and
' the rows used elsewhere stay in step.
Imports DalnoMex

Public Class Sys_Temp_Curve
    Inherits Controller_403_Tables.Sys_Temp_Curve


    Private m_objSysVariabletHeaters As Sys_VariabletHeaters

    Sub New()
        MyBase.new()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The match is by type name string, and if several objects match, the last one wins.
        For i As Integer = 0 To Me._RelatedObjects.Count - 1

            Dim it As String = Me._RelatedObjects(i).GetType.Name
            Select Case it
                Case "Sys_VariabletHeaters"
                    m_objSysVariabletHeaters = Me._RelatedObjects(i)
            End Select

        Next
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean

        ' The heater table is not sent when the base transmission fails.
        If MyBase.TransmitData(Primery, offset) = False Then
            Return False
        End If

        If m_objSysVariabletHeaters Is Nothing = False Then
            ' Writes the heater structure into its buffer just before sending, so edits made in
            ' UpdateStruct are included.
            m_objSysVariabletHeaters.CopyData(DataDirection.Write)
            If m_objSysVariabletHeaters.TransmitData(Primery, offset) = False Then
                Return False
            End If
        End If
        Return True

    End Function

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        MyBase.PrepareGridForDisplay(dg_display)
        If m_objSysVariabletHeaters Is Nothing = False Then
            If Me.m_enumVentMode = VentMode.Summer Then
                dg_display.CellFormat(13, 1) = ("{0:0.0}")
                dg_display.CellFormat(14, 1) = ("{0:0.0}")
                ' Row 12 only labels the heater section, so it is set as a header.
                dg_display.SetRowAsHeader(12, 0)
            End If
        End If
        Return (True)
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.SetRowsAndColsNum()
        ' The three extra rows exist only with heaters present in Summer mode. Rows 12 to 14 used
        ' by the other overrides depend on this.
        If m_objSysVariabletHeaters Is Nothing = False And Me.m_enumVentMode = VentMode.Summer Then
            m_intTableTotalRows += 3
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        MyBase.ConvertDataFromStructureToDataTable(dg_table)
        If m_objSysVariabletHeaters Is Nothing = False Then
            If Me.m_enumVentMode = VentMode.Summer Then
                dg_table(12, 0) = Language("PP_Set_Points.Var_Heater0")
                dg_table(13, 0) = Language("PP_Set_Points.Var_Heater1")
                dg_table(14, 0) = Language("PP_Set_Points.Var_Heater2")

                ' The header row has no value.
                dg_table(12, 1) = ""
                dg_table(13, 1) = Me.DiffToView(m_objSysVariabletHeaters.m_structVariableHeaters.Low_Output_Temp_Diff)
                dg_table(14, 1) = Me.DiffToView(m_objSysVariabletHeaters.m_structVariableHeaters.High_Output_Temp_Diff)

                UpdateHelpArray(dg_table)
            End If
        End If

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' AbortTransmit is not passed on to the base call.
        MyBase.UpdateStruct(dg_table, dg_display)

        If m_objSysVariabletHeaters Is Nothing = False Then
            If Me.m_enumVentMode = VentMode.Summer Then
                ' Grid values are converted back to stored units, the reverse of DiffToView in
                ' ConvertDataFromStructureToDataTable.
                m_objSysVariabletHeaters.m_structVariableHeaters.Low_Output_Temp_Diff = Me.DiffToTransmit(dg_table(13, 1))
                m_objSysVariabletHeaters.m_structVariableHeaters.High_Output_Temp_Diff = Me.DiffToTransmit(dg_table(14, 1))
            End If
        End If
        UpdateHelpArray(dg_table)

    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        ' Base validation runs first for every row, including the heater rows.
        MyBase.ValueValidation(row_num, col_num, dg_table)

        If m_objSysVariabletHeaters Is Nothing = False Then

            Dim MinVal As Object = 0, MaxVal As Object = 0
            Dim V_I As Object = dg_table(row_num, col_num)
            Dim IsTextPermited As Boolean = False
            ' Rows below 13 are left to the base validation.
            If row_num < 13 Then Exit Sub

            ' IsTextPermited is still False here, so empty or non-numeric heater input is always
            ' reverted.
            If IsTextPermited = False Then
                If (V_I.ToString = "") Then
                    dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
                    Exit Sub
                End If
                If CheckMinus(V_I) = False Or (IsNumeric(V_I) = False) Then
                    dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
                    Exit Sub
                End If
            End If


            Select Case row_num
                Case 13
                    MinVal = Me.DiffToView(0.3)
                    MaxVal = Me.DiffToView(10)
                    IsTextPermited = False
                    If (CheckMinMaxValue(V_I, MinVal, MaxVal) = True) Then
                        ' When a valid low difference exceeds the high one, the high one is raised
                        ' to match. For example, low 3.5 and high 2.0 makes high "3.5", and
                        ' help_array is updated too.
                        If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                            dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                            Me.help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                        End If
                    End If
                Case 14
                    ' The minimum for the high difference is the current low value, which keeps
                    ' high at or above low.
                    MinVal = dg_table(row_num - 1, col_num)
                    MaxVal = Me.DiffToView(10)
                    IsTextPermited = False
                Case Else
                    ' Rows past 14 go through the base validation again and skip the range check
                    ' below.
                    MyBase.ValueValidation(row_num, col_num, dg_table)
                    IsTextPermited = True
            End Select

            ' Range check for rows 13 and 14: a failure shows the range and reverts, and a success
            ' records the value as last accepted.
            If IsTextPermited = False Then
                If CheckMinMaxValue(V_I, MinVal, MaxVal) = False Then
                    ShowMinMaxMsg(Language("PP_Message5"), MinVal, MaxVal)
                    dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = V_I
                End If
            End If
        End If
    End Sub


End Class
