' Shows bird scale readings as a read-only five-column grid whose row layout depends on the
' controller type. InitializeTable must run before CopyData; it reads the controller type and
' memory version to choose 2 or 4 scales and the P_Bro_Or_Bre layout, then sizes the arrays and
' the record. CopyData moves the per-scale values, then a two-entry totals block, between conv_buf
' and the structures. SetRowsAndColsNum, PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable all branch on P_Bro_Or_Bre, so row counts, header rows and
' cell contents stay aligned.
Imports DalnoMex
Public Class HK_BirdsScalesNew
    Inherits cPlatinumProTable

    Private m_PerScale As HK_Per_Scales_Struct
    Private m_TotalScale As HK_Total_Scales_Struct
    ''' <summary>
    ''' Number of scales in the record, 2 or 4, set by InitializeTable; CopyData and the table
    ''' conversion both loop over it.
    ''' </summary>
    Private m_intTotalBirdScales As Byte
    ''' <summary>
    ''' True selects a seven-row layout with one totals row. False selects an eight-row layout with
    ''' female and male totals rows and a gender column per scale.
    ''' </summary>
    Private P_Bro_Or_Bre As Boolean

    Private Structure HK_Per_Scales_Struct
        Public Gender() As Short
        Public AverageWeight() As UShort
        Public NumberOfWeights() As UShort
        Public LastWeight() As UShort
        ''' <summary>
        ''' The arrays are Nothing until this constructor runs, so any element access before
        ''' InitializeTable fails.
        ''' </summary>
        Public Sub New(ByVal Scales As Integer)
            MyClass.New()
            ReDim Gender(Scales - 1)
            ReDim AverageWeight(Scales - 1)
            ReDim NumberOfWeights(Scales - 1)
            ReDim LastWeight(Scales - 1)
        End Sub
    End Structure

    Private Structure HK_Total_Scales_Struct
        Public AverageWeight() As UShort
        Public Uniformity() As UShort
        Public ReferenceWeight() As UShort
        Public DailyGain() As Short
        Public CurveOffset() As Short
        ''' <summary>
        ''' The Total argument is not used. Every array gets indices 0 and 1, which CopyData always
        ''' transfers.
        ''' </summary>
        Public Sub New(ByVal Total As Integer)
            MyClass.New()
            ReDim AverageWeight(1)
            ReDim Uniformity(1)
            ReDim ReferenceWeight(1)
            ReDim DailyGain(1)
            ReDim CurveOffset(1)
        End Sub
    End Structure

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        ' The base call runs first, and m_enumPlatinumType and m_intMemoryVersion are read only
        ' after it.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        '************************Changes here should be reflected in CopyData() AS WELL!!!!!! ************************

        Select Case m_enumPlatinumType
            Case ControllerType.PP5_5, ControllerType.PP5_5S, ControllerType.PP5_5I, ControllerType.PP5_4, ControllerType.PP5_4S, ControllerType.PP5_4I, ControllerType.PP5_5_Quest, ControllerType.PP5_5S_Quest, ControllerType.PP_Online
                ' For the listed types, a memory version below 26 gives 2 scales and 26 or above
                ' gives 4. For example, PP5_4 at version 20 gets 2 scales and the False layout, so
                ' only rows 4 and 5 of the eight rows hold scale data.
                If m_intMemoryVersion < 26 Then
                    m_intTotalBirdScales = 2
                Else
                    m_intTotalBirdScales = 4
                End If
            Case Else
                m_intTotalBirdScales = 4
        End Select

        Select Case m_enumPlatinumType

            Case ControllerType.PP5_5S, ControllerType.PP5_4, ControllerType.PP5_4I, ControllerType.PP4_4, ControllerType.PP4_4S, ControllerType.PP4_4I, ControllerType.PP5_5S_Quest, ControllerType.PP5_5I_Quest
                P_Bro_Or_Bre = False
            Case Else
                P_Bro_Or_Bre = True
        End Select

        m_PerScale = New HK_Per_Scales_Struct(m_intTotalBirdScales)
        m_TotalScale = New HK_Total_Scales_Struct(1)
        ' The record size is the sum of both structures' sizes, and the whole table data is one
        ' record of that size.
        Me.struct_size = Utilities.sizeof(m_PerScale) + Utilities.sizeof(m_TotalScale)
        m_intRecordSize = struct_size
        m_intTotalTableDataSize = m_intRecordSize
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        '************************Changes here should be reflected in InitializeTable() AS WELL!!!!!! ************************

        Dim offset As Integer = 1
        Dim i As Integer

        ' Each scale's four fields move together before the next scale, and all scales come ahead
        ' of the totals block, so the record is grouped by scale rather than by field.
        For i = 0 To m_intTotalBirdScales - 1
            ElementConverterA(conv_buf, m_PerScale.Gender(i), data_direction, offset)
            ElementConverterA(conv_buf, m_PerScale.AverageWeight(i), data_direction, offset)
            ElementConverterA(conv_buf, m_PerScale.NumberOfWeights(i), data_direction, offset)
            ElementConverterA(conv_buf, m_PerScale.LastWeight(i), data_direction, offset)
        Next

        ' Both total entries are transferred in either layout, though the True layout displays
        ' only entry 0.
        For i = 0 To 1
            ElementConverterA(conv_buf, m_TotalScale.AverageWeight(i), data_direction, offset)
            ElementConverterA(conv_buf, m_TotalScale.Uniformity(i), data_direction, offset)
            ElementConverterA(conv_buf, m_TotalScale.ReferenceWeight(i), data_direction, offset)
            ElementConverterA(conv_buf, m_TotalScale.DailyGain(i), data_direction, offset)
            ElementConverterA(conv_buf, m_TotalScale.CurveOffset(i), data_direction, offset)
        Next


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim col As Short

        For col = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' The header rows match the rows where ConvertDataFromStructureToDataTable writes
        ' captions: rows 0 and 2 for True, rows 0 and 3 for False.
        Select Case P_Bro_Or_Bre
            Case True
                dg_display.SetRowAsHeader(0)
                dg_display.SetRowAsHeader(2)
            Case False
                dg_display.SetRowAsHeader(0)
                dg_display.SetRowAsHeader(3)
        End Select

        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        ' Both layouts reserve four scale rows after their header and totals rows. With only 2
        ' scales, the last two rows stay unwritten.
        Select Case P_Bro_Or_Bre
            Case True
                m_intTableTotalRows = 7
            Case False
                m_intTableTotalRows = 8
        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i, scale As Integer


        Select Case P_Bro_Or_Bre
            Case True

                'ROW 0 Header
                For i = 0 To m_intTableTotalColumns - 1
                    dg_table(0, i) = Language("HotKeyBirdScalePerBro" & i)
                Next


                'ROW 1 Total Scales
                dg_table(1, 0) = WeightToView(m_TotalScale.AverageWeight(0) / 1000)
                ' Weights, daily gain and curve offset are divided by 1000 before WeightToView, so
                ' 1850 becomes 1.85. Uniformity is shown as stored.
                dg_table(1, 1) = WeightToView(m_TotalScale.DailyGain(0) / 1000)
                dg_table(1, 2) = m_TotalScale.Uniformity(0)
                dg_table(1, 3) = WeightToView(m_TotalScale.ReferenceWeight(0) / 1000)
                dg_table(1, 4) = WeightToView(m_TotalScale.CurveOffset(0) / 1000)


                'ROW 2 Header
                For i = 0 To m_intTableTotalColumns - 1
                    dg_table(2, i) = Language("HotKeyBirdScaleTotalBro" & i)
                Next
                ' The last caption is replaced with "---", matching the "---" in column 4 of each
                ' scale row.
                dg_table(2, m_intTableTotalColumns - 1) = "---"

                'ROW 3,4,5,6

                For scale = 0 To m_intTotalBirdScales - 1
                    ' Scale rows start at row 3 and show a 1-based number, so scale index 0 is
                    ' labelled 1.
                    dg_table(scale + 3, 0) = scale + 1
                    dg_table(scale + 3, 1) = WeightToView(m_PerScale.AverageWeight(scale) / 1000)
                    dg_table(scale + 3, 2) = m_PerScale.NumberOfWeights(scale)
                    dg_table(scale + 3, 3) = WeightToView(m_PerScale.LastWeight(scale) / 1000)
                    dg_table(scale + 3, m_intTableTotalColumns - 1) = "---"
                Next

            Case False


                'ROW 0 Header
                dg_table(0, 0) = ""
                ' Columns 1 to 3 take keys PerBre0 to PerBre2, shifted down by one from the column
                ' index, and columns 0 and 4 stay blank.
                For i = 1 To m_intTableTotalColumns - 2
                    dg_table(0, i) = Language("HotKeyBirdScalePerBre" & i - 1)
                Next
                dg_table(0, 4) = ""


                'ROW 1 Total Scale Female
                dg_table(1, 0) = Language("PP_Female")
                ' Totals entry 0 fills the female row and entry 1 the male row below it; neither
                ' has a value in column 4.
                dg_table(1, 1) = WeightToView(m_TotalScale.AverageWeight(0) / 1000)
                dg_table(1, 2) = m_TotalScale.Uniformity(0)
                dg_table(1, 3) = WeightToView(m_TotalScale.ReferenceWeight(0) / 1000)
                dg_table(1, 4) = "---"

                'ROW 2 Total Scale Male
                dg_table(2, 0) = Language("PP_Male")
                dg_table(2, 1) = WeightToView(m_TotalScale.AverageWeight(1) / 1000)
                dg_table(2, 2) = m_TotalScale.Uniformity(1)
                dg_table(2, 3) = WeightToView(m_TotalScale.ReferenceWeight(1) / 1000)
                dg_table(2, 4) = "---"

                'ROW 3 header
                For i = 0 To m_intTableTotalColumns - 1
                    ' This header continues the key numbering of row 0, using PerBre3 to PerBre7.
                    dg_table(3, i) = Language("HotKeyBirdScalePerBre" & i + 3)
                Next

                'Per Scales


                For scale = 0 To m_intTotalBirdScales - 1
                    dg_table(scale + 4, 0) = scale + 1
                    ' The stored gender code is appended to the key, so each code needs its own
                    ' HotKeyBirdScaleBreeder entry in the language table.
                    dg_table(scale + 4, 1) = Language("HotKeyBirdScaleBreeder" & m_PerScale.Gender(scale))
                    dg_table(scale + 4, 2) = WeightToView(m_PerScale.AverageWeight(scale) / 1000)
                    dg_table(scale + 4, 3) = m_PerScale.NumberOfWeights(scale)
                    dg_table(scale + 4, 4) = WeightToView(m_PerScale.LastWeight(scale) / 1000)
                Next

        End Select


    End Sub

End Class
