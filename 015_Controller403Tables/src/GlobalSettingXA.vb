' Edits general scale settings (sexed or mixed mode, uniformity range and curve selection) and, in
' the derived BirdScaleSettingXA, the weighing begin and end times, range and two reference
' weights. Both classes share one settings struct that CopyData fills from or writes to the
' conversion buffer. CopyData also updates the scale mode from the sexed/mixed field, and the
' derived class uses that mode to decide whether the reference weight rows exist. Grid text comes
' from the struct, and edited values go back through UpdateStruct. The derived class also
' transmits its ReferenceWeight object after the base data.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports Ralsator

Public Class GlobalSettingXA
    Inherits cTable

    Protected m_structGlobalSetting As GlobalSetting_StructXA
    'new
    Public Sub New()
        m_intTableCommandID = 58
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public ReadOnly Property CurveSelector As Byte
        Get
            Return m_structGlobalSetting.CurveSelect
        End Get
    End Property

    Public Overrides Property ScaleMode As DalnoMex.ScaleMode
        Get
            Return m_enumScaleMode
        End Get
        Set(value As DalnoMex.ScaleMode)
            m_enumScaleMode = value
        End Set
    End Property

    ''' <summary>
    ''' The field order here is the buffer layout, and the derived class relies on it too, since it
    ''' does not override CopyData.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)

        Dim scale_mode As Integer = 1
        Try
            ElementConverter(conv_buf, m_structGlobalSetting.SexedOrMixed, data_direction, scale_mode, _IsBigEndian)
            ' Runs right after SexedOrMixed is converted, so the scale mode follows the value just
            ' read from or written to the buffer.
            m_enumScaleMode = m_structGlobalSetting.SexedOrMixed
            ElementConverter(conv_buf, m_structGlobalSetting.UniformityRange, data_direction, scale_mode, _IsBigEndian)
            ElementConverter(conv_buf, m_structGlobalSetting.CurveSelect, data_direction, scale_mode, _IsBigEndian)
            ElementConverter(conv_buf, m_structGlobalSetting.Range, data_direction, scale_mode, _IsBigEndian)

            ElementConverter(conv_buf, m_structGlobalSetting.BeginTime, data_direction, scale_mode, _IsBigEndian)
            ElementConverter(conv_buf, m_structGlobalSetting.EndTime, data_direction, scale_mode, _IsBigEndian)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The combo entries are added in suffix order 0, 1, 2. This matches the language keys that
    ''' ConvertDataFromStructureToDataTable builds from the stored numbers.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            dg_display.CellPresentation(Column:=0, Row:=1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(Column:=2, Row:=1) = New DataGridViewComboBoxCell

            dg_display.ComboCellList(Column:=0, Row:=1) = Language("PP_Sexed_Mixed0")
            dg_display.ComboCellList(Column:=0, Row:=1) = Language("PP_Sexed_Mixed1")


            dg_display.ComboCellList(Column:=2, Row:=1) = Language("PP_Curve_Selector0")
            dg_display.ComboCellList(Column:=2, Row:=1) = Language("PP_Curve_Selector1")
            dg_display.ComboCellList(Column:=2, Row:=1) = Language("PP_Curve_Selector2")


            dg_display.CellFormat(Column:=1, Row:=1) = "{0:0}"
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Three label/value rows: sexed or mixed, uniformity range and curve selector.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 3
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Try
            dg_table(0, 0) = Language("PP_Scale_General0")
            dg_table(1, 0) = Language("PP_Scale_General3")
            dg_table(2, 0) = Language("PP_Scale_General4")

            ' The key is built by appending the stored number. For example, CurveSelect 2 gives
            ' "PP_Curve_Selector2".
            dg_table(0, 1) = Language("PP_Sexed_Mixed" & m_structGlobalSetting.SexedOrMixed)
            dg_table(1, 1) = m_structGlobalSetting.UniformityRange
            dg_table(2, 1) = Language("PP_Curve_Selector" & m_structGlobalSetting.CurveSelect)

            UpdateHelpArray(dg_table)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The two combo rows are read from dg_display, while the numeric uniformity row is read from
    ''' dg_table.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            m_structGlobalSetting.SexedOrMixed = dg_display(0, 1)
            m_structGlobalSetting.UniformityRange = dg_table(1, 1)
            m_structGlobalSetting.CurveSelect = dg_display(2, 1)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only row 1, the uniformity range, is checked, against 5 to 30. For example, entering 40
    ''' shows the min/max message and puts back the value saved in help_array. An accepted value is
    ''' saved there for the next revert.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim temp_val, min, max As Object

        min = 5
        max = 30

        Select Case row_num
            Case 1
                temp_val = dg_table(row_num, col_num)
                If (CheckMinMaxValue(temp_val, min, max)) Then
                    dg_table(row_num, col_num) = temp_val
                    help_array(row_num, col_num) = dg_table(row_num, col_num)
                Else
                    ShowMinMaxMsg(Language("PP_Message5"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)

                End If
            Case Else

        End Select

    End Sub


    ''' <summary>
    ''' Passes the current scale mode out to callers that collect table variables.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_enumScaleMode)

    End Sub

End Class

''' <summary>
''' Reuses the base class's struct, CopyData and scale mode. It shows a different set of rows, which
''' depends on whether the mode is Mixed.
''' </summary>
Public Class BirdScaleSettingXA
    Inherits GlobalSettingXA

    Private m_objReferenceWeight As ReferenceWeight


    Public Sub New()

    End Sub

    ''' <summary>
    ''' After base initialisation, finds the related object whose type name is ReferenceWeight. If
    ''' several match, the last one is kept. The caption then gets the label for the current scale
    ''' mode.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim i As Integer
        For i = 0 To DirectCast(_RelatedObjects, List(Of Object)).Count - 1
            Dim temp As String = DirectCast(_RelatedObjects, List(Of Object))(i).GetType().Name
            Select Case temp
                Case "ReferenceWeight"
                    m_objReferenceWeight = DirectCast(_RelatedObjects, List(Of Object))(i)
                Case Else
            End Select
        Next
        m_strTableCaption = m_strTableCaption & " (" & Language("PP_Sexed_Mixed" & Trim(m_enumScaleMode).ToString) & ")"


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 0 and 1 hold times and use a two-part "00:00" format. Row 2 is the whole-number
        ' range.
        dg_display.RowFormat(0) = "{0:00:00}"
        dg_display.RowFormat(1) = "{0:00:00}"
        dg_display.RowFormat(2) = "{0:0}"

        If m_enumScaleMode = DalnoMex.ScaleMode.Mixed Then
            ' Reference weights show three decimals when the unit is grams and two decimals
            ' otherwise.
            If (weight_unit = WeightUnits.gr) Then
                dg_display.RowFormat(3) = "{0:0.000}"
                dg_display.RowFormat(4) = "{0:0.000}"
            Else
                dg_display.RowFormat(3) = "{0:0.00}"
                dg_display.RowFormat(4) = "{0:0.00}"
            End If
        End If
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3
        ' The two reference weight rows are added only in Mixed mode.
        ' ConvertDataFromStructureToDataTable and UpdateStruct use the same condition.
        If m_enumScaleMode = DalnoMex.ScaleMode.Mixed Then
            m_intTableTotalRows += 2
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Try
            dg_table(0, 0) = Language("BirdScaleSetting_StartTime")
            dg_table(1, 0) = Language("BirdScaleSetting_EndTime")
            dg_table(2, 0) = Language("BirdScaleSetting_Range")

            ' The stored times are numbers, converted to display form here and converted back with
            ' FromTimeToNum in UpdateStruct.
            dg_table(0, 1) = FromNumToTime(m_structGlobalSetting.BeginTime)
            dg_table(1, 1) = FromNumToTime(m_structGlobalSetting.EndTime)
            dg_table(2, 1) = m_structGlobalSetting.Range


            If m_enumScaleMode = DalnoMex.ScaleMode.Mixed Then
                dg_table(3, 0) = Language("BirdScaleSetting_ReferenceWeight1")
                dg_table(4, 0) = Language("BirdScaleSetting_ReferenceWeight2")

                ' Needs m_objReferenceWeight, which InitializeTable sets from the related objects.
                ' Weights 1 and 2 go to rows 3 and 4.
                dg_table(3, 1) = WeightToView(m_objReferenceWeight.Weight(1), False)
                dg_table(4, 1) = WeightToView(m_objReferenceWeight.Weight(2), False)
            End If

            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateDataGridVer5")
        End Try
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structGlobalSetting.BeginTime = FromTimeToNum(dg_table(0, 1))
        m_structGlobalSetting.EndTime = FromTimeToNum(dg_table(1, 1))

        ' The range is read from dg_display, unlike the times and weights, which are read from
        ' dg_table.
        m_structGlobalSetting.Range = dg_display(2, 1)

        If m_enumScaleMode = DalnoMex.ScaleMode.Mixed Then
            m_objReferenceWeight.Weight(1) = WeightToTransmit(dg_table(3, 1))
            m_objReferenceWeight.Weight(2) = WeightToTransmit(dg_table(4, 1))
        End If
    End Sub

    ''' <summary>
    ''' The base table is sent first. If that fails, the reference weights are not sent. Otherwise
    ''' they are copied into their own buffer and sent with the same Primery and offset, and that
    ''' result is returned.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        If MyBase.TransmitData(Primery, offset) = False Then Return False

        m_objReferenceWeight.CopyData(DataDirection.FromStruct2Buff)
        Return m_objReferenceWeight.TransmitData(Primery, offset)

    End Function
End Class
