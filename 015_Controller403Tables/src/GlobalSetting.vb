' Holds the scale's base settings as a three-row grid for sexed/mixed mode, uniformity range and
' curve selection, using command ID 58 and backed by m_structGlobalSetting. CopyData moves that
' structure to or from conv_buf in a fixed field order. It also refreshes m_enumScaleMode, which
' derived tables such as BirdScaleSetting use to pick their layout. The mode and curve rows are
' combo cells whose entry order matches the number stored in the structure. Language keys built by
' appending that number therefore name the selected entry.
Imports DalnoMex
Imports SolnoLio

Public Class GlobalSetting
    Inherits cTable
    Protected m_structGlobalSetting As GlobalSetting_Struct
    Public Sub New()
        MyBase.New
        m_intTableCommandID = 58
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub
    ''' <summary>
    ''' Returns the structure's curve selection as last loaded by CopyData or written by
    ''' UpdateStruct.
    ''' </summary>
    Public ReadOnly Property CurveSelector As Byte
        Get
            CurveSelector = m_structGlobalSetting.CurveSelect
        End Get
    End Property
    ''' <summary>
    ''' Setting this changes only m_enumScaleMode, not SexedOrMixed in the structure; the next
    ''' CopyData overwrites it from the structure.
    ''' </summary>
    Public Overrides Property ScaleMode As ScaleMode
        Get
            Return m_enumScaleMode
        End Get
        Set(value As ScaleMode)
            m_enumScaleMode = value
        End Set
    End Property
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' indx starts at 1, and the same variable goes to every ElementConverter call, so the call
        ' order fixes each field's place in conv_buf; inserting or reordering a call shifts every
        ' later field.
        Dim indx As Integer = 1
        Dim byte_type As Byte
        Try
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.SexedOrMixed, data_direction, indx, _IsBigEndian)
            ' Recomputed straight after the mode field so the enum matches the structure in either
            ' direction.
            m_enumScaleMode = CType(m_structGlobalSetting.SexedOrMixed, DalnoMex.ScaleMode)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.UniformityRange, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.CurveSelect, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.HiRangeForSexed, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.LowRangeForSexed, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.FemaleHiRangeForMixed, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.FemaleLowRangeForMixed, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.MaleHiRangeForMixed, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.MaleLowRangeForMixed, data_direction, indx, _IsBigEndian)
            ' byte_type is a local, not a structure field: it only fills its buffer slot so
            ' BeginTime and EndTime land after it, and whatever it reads is dropped.
            Utilities.ElementConverter(conv_buf, byte_type, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.BeginTime, data_direction, indx, _IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structGlobalSetting.EndTime, data_direction, indx, _IsBigEndian)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim retVal As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' Each ComboCellList assignment supplies one entry, so the mode combo lists keys 0 and
            ' 1 and the curve combo lists keys 0 to 2.
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            'Sexed / Mixed
            dg_display.ComboCellList(0, 1) = Language("PP_Sexed_Mixed0")
            dg_display.ComboCellList(0, 1) = Language("PP_Sexed_Mixed1")

            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(2, 1) = Language("PP_Curve_Selector0")
            dg_display.ComboCellList(2, 1) = Language("PP_Curve_Selector1")
            dg_display.ComboCellList(2, 1) = Language("PP_Curve_Selector2")


            dg_display.CellFormat(1, 1) = "{0:0}"
            retVal = True
        Catch ex As Exception
            ' A setup failure reports False instead of throwing.
            retVal = False
        End Try
        Return retVal
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 3
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            ' Labels go in column 0 and values in column 1; a CurveSelect of 2 shows
            ' Language("PP_Curve_Selector2"). Exceptions are ignored, leaving earlier cells filled
            ' and help_array not refreshed.
            dg_table(0, 0) = Language("PP_Scale_General0")
            dg_table(1, 0) = Language("PP_Scale_General3")
            dg_table(2, 0) = Language("PP_Scale_General4")
            dg_table(0, 1) = Language("PP_Sexed_Mixed" & m_structGlobalSetting.SexedOrMixed)
            dg_table(1, 1) = m_structGlobalSetting.UniformityRange
            dg_table(2, 1) = Language("PP_Curve_Selector" & m_structGlobalSetting.CurveSelect)
            UpdateHelpArray(dg_table)
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            ' Mode and curve come from the display grid's combo selections and uniformity from the
            ' table text; m_enumScaleMode is not updated here, and a conversion error keeps the
            ' fields set before it.
            m_structGlobalSetting.SexedOrMixed = dg_display(0, 1)
            m_structGlobalSetting.UniformityRange = dg_table(1, 1)
            m_structGlobalSetting.CurveSelect = dg_display(2, 1)
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim temp, Min, Max As Object
        Min = 5
        Max = 30

        ' Only the uniformity row is range-checked. A value of 12 is kept and saved to help_array,
        ' while 35 shows PP_Message5 with the limits and reverts; the combo rows are not checked
        ' here.
        If row_num = 1 Then
            temp = dg_table(row_num, col_num)
            If CheckMinMaxValue(temp, Min, Max) Then
                dg_table(row_num, col_num) = temp
                help_array(row_num, col_num) = dg_table(row_num, col_num)
            Else
                ShowMinMaxMsg(Language("PP_Message5"), Min, Max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
        Else
        End If
    End Sub
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Hands the current scale mode to the caller's list.
        VariablesList.Add(m_enumScaleMode)
    End Sub
End Class
