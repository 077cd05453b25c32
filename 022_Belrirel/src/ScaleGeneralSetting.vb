''' <summary>
''' Holds the scale's five general setting bytes and moves them to and from conv_buf for table
''' version 6. It shows them as a five-row grid in which rows 0 and 4 are combo boxes and rows 1 to
''' 3 are range-checked numbers. Each CopyData also casts the scale type byte to DalnoMex.ScaleMode
''' and keeps it in m_enumScaleMode, which UpdateVariables hands out. Grid edits are kept or
''' reverted against help_array by ValueValidation and reach the structure through UpdateStruct.
''' Exceptions while copying, filling the grid or updating the structure are swallowed without a
''' message.
''' </summary>
Public Class ScaleGeneralSetting
    Inherits SolnoLio.cPlatinumTable

#Region "Structures"
    'TableID = 0x85, Revision: 1
    Private Structure ScaleGeneralSetting_Struct
        Dim Sexed_Or_Mixed As Byte
        Dim Tare_Sensitivity As Byte
        Dim Weight_Sensitivity As Byte
        Dim Uniformity As Byte
        Dim Curve_select As Byte
    End Structure
#End Region

#Region "Variables"
    Private general_setting As ScaleGeneralSetting_Struct
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the curve byte as last copied or edited, not the label shown for it.
    ''' </summary>
    Public ReadOnly Property CurveSelector() As Byte
        Get
            Return general_setting.Curve_select
        End Get
    End Property

#End Region

    Public Sub New()
        m_intTableCommandID = 133
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub

#Region "Transmit"
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim element_to_convert As Integer = 1

        Try
            ' Five single-byte elements in a fixed order; that order is their byte layout in
            ' conv_buf.
            DalnoMex.Utilities.ElementConverter(conv_buf, general_setting.Sexed_Or_Mixed, data_direction, element_to_convert, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, general_setting.Tare_Sensitivity, data_direction, element_to_convert, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, general_setting.Weight_Sensitivity, data_direction, element_to_convert, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, general_setting.Uniformity, data_direction, element_to_convert, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, general_setting.Curve_select, data_direction, element_to_convert, IsBigEndian)
            ' Set after the bytes are converted in either direction. Edits made through
            ' UpdateStruct therefore do not change the scale mode until CopyData runs again.
            m_enumScaleMode = CType(general_setting.Sexed_Or_Mixed, DalnoMex.ScaleMode)
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Display"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 6 Then
            PrepareGridForDisplay = DisplayDataGridVer6(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' Rows 0 and 4 become combo boxes. Their option keys end in 0, 1 or 2, the same suffix
            ' UpdateDataGridVer6 builds from the stored byte.
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell


            dg_display.ComboCellList(0, 1) = Language("PPE_Scale_Set_MS_Combo0")
            dg_display.ComboCellList(0, 1) = Language("PPE_Scale_Set_MS_Combo1")

            dg_display.ComboCellList(4, 1) = Language("PPE_Scale_Set_Curve_Combo0")
            dg_display.ComboCellList(4, 1) = Language("PPE_Scale_Set_Curve_Combo1")
            dg_display.ComboCellList(4, 1) = Language("PPE_Scale_Set_Curve_Combo2")

            ' Rows 1 to 3 hold plain integers.
            dg_display.CellFormat(1, 1) = "{0:0}"
            dg_display.CellFormat(2, 1) = "{0:0}"
            dg_display.CellFormat(3, 1) = "{0:0}"

            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

    Public Overrides Sub SetRowsAndColsNum()

        ' Unlike the other tables in this document, these counts are set whatever the table
        ' version.
        m_intTableTotalRows = 5
        m_intTableTotalColumns = 2

    End Sub

#Region "convert data"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Try
            For i = 0 To m_intTableTotalRows - 1
                ' Str puts a leading space before a non-negative number and Trim removes it, so i
                ' = 3 gives the key PPE_Scale_Global_Set3.
                dg_table(i, 0) = Language("PPE_Scale_Global_Set" & Trim(Str(i)))
            Next
            'scale type
            dg_table(0, 1) = Language("PPE_Scale_Set_MS_Combo" & general_setting.Sexed_Or_Mixed)
            ' Rows 1 to 3 show the raw bytes. Rows 0 and 4 show the label whose key ends in the
            ' stored value, so a Curve_select of 2 shows PPE_Scale_Set_Curve_Combo2.
            dg_table(1, 1) = general_setting.Tare_Sensitivity
            dg_table(2, 1) = general_setting.Weight_Sensitivity
            dg_table(3, 1) = general_setting.Uniformity
            'curve selector
            dg_table(4, 1) = Language("PPE_Scale_Set_Curve_Combo" & general_setting.Curve_select)


            UpdateHelpArray(dg_table)

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Update Structure"
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' The combo rows are read from dg_display rather than dg_table. CByte throws on a non-numeric
    ''' value or one outside 0 to 255, and the swallowed exception leaves that field and every later
    ''' one unchanged.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Try
            'scale type
            general_setting.Sexed_Or_Mixed = CByte(dg_display.Item(0, 1))
            general_setting.Tare_Sensitivity = CByte(dg_table(1, 1))
            general_setting.Weight_Sensitivity = CByte(dg_table(2, 1))
            general_setting.Uniformity = CByte(dg_table(3, 1))
            'curve selector
            general_setting.Curve_select = CByte(dg_display.Item(4, 1))

        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Rows 0 and 4 return at once. An empty cell, or a negative or non-numeric value, is restored
    ''' from help_array before returning. Anything else is checked against its row's range.
    ''' </summary>
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min, max As Object
        min = 0
        max = 0
        Dim value As Object = dg_table(row_num, col_num)
        Try
            'if row number=0 then there is a combobox and no validation check is needed
            If row_num = 0 Or row_num = 4 Then Exit Sub
            'check if value empty- if yes, set it to default
            If dg_table(row_num, col_num).ToString() = "" Then dg_table(row_num, col_num) = help_array(row_num, col_num) : Exit Sub
            'check if minus value received
            If Not DalnoMex.Utilities.CheckMinus(value) Or Not IsNumeric(value) Then dg_table(row_num, col_num) = help_array(row_num, col_num) : Exit Sub
            'check if value is out of range
            Select Case row_num
                ' Rows 1 and 2 accept 1 to 10 and row 3 accepts 5 to 30. With five rows and rows 0
                ' and 4 already returned, no row reaches the check with min and max still 0.
                Case 1, 2
                    min = 1 : max = 10
                Case 3
                    min = 5 : max = 30
            End Select
            'show error msg if value out of range
            If DalnoMex.Utilities.CheckMinMaxValue(value, min, max) Then
                ' An accepted value is also copied into help_array, so a later invalid entry in
                ' that cell falls back to it. A rejected value shows the message with the row's
                ' limits and restores the last accepted value.
                dg_table(row_num, col_num) = value
                help_array(row_num, col_num) = dg_table(row_num, col_num)
            Else
                DalnoMex.Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If


        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Hands m_enumScaleMode out as a Byte through the ByRef parameter. It reflects the last
    ''' CopyData, not later grid edits.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        param = m_enumScaleMode

    End Sub
End Class
