' Edits a single bird curve offset weight. For memory versions 1 to 23 the stored value passes
' through the weight conversions unscaled. For later versions it is kept in thousandths, so
' display divides it by 1000 and sending multiplies it by 1000. In later versions, scale mode 0
' marks the setting not active, makes the grid read-only and sends an offset of 0. ValueValidation
' bounds edits to plus or minus 1 or 2 weight units, depending on version.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.Windows.Forms

Public Class Sys_BirdCurveNew
    Inherits cPlatinumProTable

    Private Offset As Single

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 218
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub
    Public Property Offset_BirdCurve() As Single
        Get
            Return Me.Offset
        End Get
        Set(ByVal value As Single)
            Me.Offset = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Named offset1 because VB names ignore case, so a local named offset would hide the field
        ' Offset; the offset value is the only field in conv_buf, starting at position 1.
        Dim offset1 As Int32 = 1
        Utilities.ElementConverterA(conv_buf, Me.Offset, data_direction, offset1)

    End Sub



    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter


        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Kilograms show three decimals; other units show two.
        If m_objProgramSetup.WeightUnit = WeightUnits.Kilograms Then
            dg_display.CellFormat(0, 1) = "{0:0.000}"

        Else
            dg_display.CellFormat(0, 1) = "{0:0.00}"

        End If
        ' From version 24, scale mode 0 makes the whole grid read-only, matching the not-active
        ' row that ConvertDataFromStructureToDataTable shows.
        If m_intMemoryVersion >= 24 Then
            If m_objProgramSetup.ScaleModeBro = 0 Then ' 0 = Lbs/ 1= kg
                dg_display.TheDataGrid.ReadOnly = True
            End If
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case m_intMemoryVersion
            Case 1 To 23
                dg_table(0, 0, -1) = Language("Sys_BirdCurveOffset")
                dg_table.AddData(WeightToView(Offset, False), 0, 1)


            Case Else
                If m_objProgramSetup.ScaleModeBro = 0 Then ' 0 = Lbs/ 1= kg
                    dg_table(0, 0, -1) = Language("SetNotActive")
                    dg_table(0, 1, -1) = Language("PP_na")
                Else
                    dg_table(0, 0, -1) = Language("Sys_BirdCurveOffset")
                    ' A stored 1500 is passed to WeightToView as 1.5.
                    dg_table.AddData(WeightToView(Me.Offset / 1000, False), 0, 1)
                End If
        End Select


        MyBase.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case m_intMemoryVersion
            Case 1 To 23
                Me.Offset = WeightToTransmit(dg_table(0, 1, -1))

            Case Else
                If m_objProgramSetup.ScaleModeBro = 0 Then ' 0 = Lbs/ 1= kg
                    Me.Offset = 0
                Else
                    ' The reverse step: an entered 1.5 becomes 1500 before WeightToTransmit.
                    Me.Offset = WeightToTransmit(dg_table(0, 1, -1) * 1000)
                End If

        End Select

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minvalue As Object = 0
        Dim maxvalue As Object = 0
        Dim grid_value As Object

        grid_value = dg_table(row_num, col_num, -1)


        ' An empty cell puts back the last accepted value instead of going through the range
        ' check.
        If grid_value.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case m_intMemoryVersion
            Case 1 To 23
                ' The limits pass through WeightToView, so they are in the same units as the
                ' entered value.
                minvalue = WeightToView(-1, False)
                maxvalue = WeightToView(1, False)

            Case Else
                minvalue = WeightToView(-2, False)
                maxvalue = WeightToView(2, False)
        End Select
        If CheckMinMaxValue(grid_value, minvalue, maxvalue) = False Then

            ShowMinMaxMsg(Language("PP_Message5"), minvalue, maxvalue)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            ' An accepted value becomes the one that later rejections restore.
            help_array(row_num, col_num) = grid_value

        End If
    End Sub
End Class
