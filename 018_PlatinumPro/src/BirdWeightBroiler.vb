' Holds broiler bird weights either as one target weight or as a curve of 71 day/weight pairs, and
' moves them between the controller buffer, a two-column grid and the Weight structure.
' m_enumScaleModeBro chooses the view: Auto shows a single weight row, Curve0 shows the curve with
' editable weights and any other mode shows the curve read-only. The same field drives row count,
' conversion, UpdateStruct and validation, so it must be set before the grid is built. CopyData
' transfers the single weight and the whole curve in every mode. Curve weights are stored as
' UInt16 and scaled by 1000 between stored and displayed form.
Imports System.Windows.Forms
Imports DalnoMex

Public Class BirdWeightBroiler
    Inherits cPlatinumProTable

    Public Weight As Weight_Struct
    ''' <summary>
    ''' Highest curve index; arrays declared with this bound hold CURVE + 1 = 71 entries, matching
    ''' the 71 grid rows used in curve modes.
    ''' </summary>
    Public Const CURVE As Integer = 70

    Public Sub New()
        m_intTableCommandID = 308
        Weight = New Weight_Struct()
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    ''' <summary>
    ''' The getter reads the mode from m_objProgramSetup, while the setter writes
    ''' m_enumScaleModeBro, the field that the grid methods below test.
    ''' </summary>
    Public Property ScaleModeBro As DalnoMex.ScaleModeBro
        Get
            Return m_objProgramSetup.ScaleModeBro
        End Get
        Set(value As DalnoMex.ScaleModeBro)
            m_enumScaleModeBro = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim bufferIndex As Integer = 1

        Utilities.ElementConverterA(conv_buf, Weight.Weight, data_direction, bufferIndex)

        ' Buffer layout after the Single weight: for each of the 71 indexes a day followed by its
        ' weight, interleaved rather than as two separate arrays.
        For i = 0 To CURVE
            Utilities.ElementConverterA(conv_buf, Weight.CurveDay(i), data_direction, bufferIndex)
            Utilities.ElementConverterA(conv_buf, Weight.CurveWeight(i), data_direction, bufferIndex)

        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Grams get three decimal places and other units two.
        If Me.WeightUnit = DalnoMex.WeightUnits.Grams Then
            dg_display.ColumnFormat(1) = "{0:0.000}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.00}"
        End If

        Select Case m_enumScaleModeBro
            Case DalnoMex.ScaleModeBro.Auto
                dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Description")
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Value")

                dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).ReadOnly = True
            ' In Curve0 only the weight column is editable; in Auto only the value column; in any
            ' other mode the whole grid is read-only.
            Case DalnoMex.ScaleModeBro.Curve0
                dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Weight")

                dg_display.TheDataGrid.Columns(0).ReadOnly = True
            Case Else
                dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Weight")

                dg_display.TheDataGrid.ReadOnly = True
        End Select

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case m_enumScaleModeBro
            Case DalnoMex.ScaleModeBro.Auto
                m_intTableTotalRows = 1
            Case Else
                ' 71 rows is CURVE + 1, one per curve index.
                m_intTableTotalRows = 71
        End Select

        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case m_enumScaleModeBro
            Case DalnoMex.ScaleModeBro.Auto
                dg_table(0, 0) = Language("BirdScaleWeightAuto")
                dg_table(0, 1) = WeightToView(Weight.Weight, False)
            Case Else
                For i As Integer = 0 To CURVE
                    dg_table(i, 0) = Weight.CurveDay(i)
                    ' The stored curve weight is divided by 1000 before conversion, e.g. a stored
                    ' 2500 reaches WeightToView as 2.5; UpdateStruct multiplies the cell by 1000
                    ' again before WeightToTransmit.
                    dg_table(i, 1) = WeightToView(Weight.CurveWeight(i) / 1000, False)
                Next
        End Select

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case m_enumScaleModeBro
            Case DalnoMex.ScaleModeBro.Auto
                ' Auto mode writes only the single weight; the curve arrays keep what they held,
                ' and CopyData still sends them.
                Weight.Weight = WeightToTransmit(dg_table(0, 1))
            Case Else
                For i As Integer = 0 To CURVE
                    Weight.CurveDay(i) = dg_table(i, 0)
                    ' Both the day and the converted weight land in UInt16 fields, so the values
                    ' must lie in 0 to 65535.
                    Weight.CurveWeight(i) = WeightToTransmit(dg_table(i, 1) * 1000)

                Next
        End Select


    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim check_value = dg_table.Item(row_num, col_num)

        ' Empty and non-numeric entries raise no message: the cell reverts to the value held in
        ' help_array for that position.
        If dg_table.Item(row_num, col_num).ToString() = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        If Utilities.CheckMinus(check_value) = False Or IsNumeric(check_value) = False Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' Limits: the day column allows 0 to 150 and every weight cell allows 0 up to 30 passed
        ' through WeightToView, so the weight limit follows the display unit.
        Select Case m_enumScaleModeBro
            Case DalnoMex.ScaleModeBro.Auto
                min = 0
                max = WeightToView(30, False)
            Case Else
                Select Case col_num
                    Case 0
                        min = 0
                        max = 150
                    Case 1
                        min = 0
                        max = WeightToView(30, False)
                End Select
        End Select

        ' On success the value is also copied into help_array, so later rejected edits revert to
        ' it; on failure a min/max message is shown before reverting.
        If Utilities.CheckMinMaxValue(check_value, min, max) Then
            dg_table.Item(row_num, col_num) = check_value
            help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
        Else
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)

        End If

    End Sub

#Region "Structures"
    Public Class Weight_Struct
        Public Weight As Single

        ''' <summary>
        ''' Bound CURVE gives 71 entries each; a day and its weight share one index.
        ''' </summary>
        Public CurveDay(CURVE) As UInt16
        Public CurveWeight(CURVE) As UInt16

    End Class
#End Region

End Class
