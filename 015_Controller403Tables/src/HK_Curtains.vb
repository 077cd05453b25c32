' Holds a record of target, position and step number for eight vents, moves it to and from the
' conversion buffer, and shows it as a read-only grid of nine rows and four columns. CopyData
' walks the record's three arrays in a fixed order. ConvertDataFromStructureToDataTable maps array
' slots 0 to 7 onto grid rows. Row 5 is left blank as a spacer, and the labels and values of rows
' 6 to 8 depend on the vent mode.
Imports Ralsator.modConsts
Imports DalnoMex.Utilities
Imports System.Windows.Forms.DataGridViewContentAlignment


Public Class HK_Curtains
    Inherits SolnoLio.cPlatinumTable

    Protected m_structHK As HK_Curtain_Struct
    Const TOTAL_VENTS As Byte = 8

    Public Sub New()
        m_intTableCommandID = 86
        ' ReDim takes an upper bound, so passing TOTAL_VENTS - 1 (7) gives each array eight
        ' elements, indices 0 to 7.
        m_structHK = New HK_Curtain_Struct(TOTAL_VENTS - 1)
        struct_size = sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub
    Protected Structure HK_Curtain_Struct
        Dim VentTarget() As Short
        Dim VentPosition() As Short
        Dim StepNo() As Short
        Sub New(TotalVent As Object)
            ReDim VentTarget(TotalVent)
            ReDim VentPosition(TotalVent)
            ReDim StepNo(TotalVent)
        End Sub

    End Structure
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer
        Dim offset_1 As Integer = 1
        ' One offset_1 runs through all three loops, so the buffer holds all eight targets, then
        ' all eight positions, then all eight step numbers; reordering the loops would shift every
        ' later field.
        For index = 0 To m_structHK.VentTarget.Length - 1
            ElementConverterA(conv_buf, m_structHK.VentTarget(index), data_direction, offset_1)
        Next
        For index = 0 To m_structHK.VentPosition.Length - 1
            ElementConverterA(conv_buf, m_structHK.VentPosition(index), data_direction, offset_1)
        Next
        For index = 0 To m_structHK.StepNo.Length - 1
            ElementConverterA(conv_buf, m_structHK.StepNo(index), data_direction, offset_1)
        Next
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = MiddleCenter
        dg_display.ColumnAlignment(2) = MiddleCenter
        dg_display.ColumnAlignment(3) = MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("HK_CurtainTargetHeader"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("HK_CurtainPositionHeader"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language("HK_CurtainStepHeader"))
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.ColumnFormat(2) = "{0:0.0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 9
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' Column 0 holds the row labels: rows 0 to 3 are curtains 1 to 4, and row 4 is the tunnel
        ' pressure row.
        For VentCount As Integer = 0 To 3
            dg_table(VentCount, 0) = Language("PP_Curtain") & " " & VentCount + 1
        Next
        dg_table(4, 0) = Language("PP_PRESSURE_tunnel")
        ' Row 7 gets a label only in the two-vent mode; otherwise only row 6 is labelled as a
        ' vent.
        If m_enumVentMode = DalnoMex.VentMode.FirstAndSecondVent Then
            dg_table(6, 0) = Language("FirstVent")
            dg_table(7, 0) = Language("SecondVent")
        Else
            dg_table(6, 0) = Language("PP_Vent")
        End If

        dg_table(8, 0) = Language("Sys_Param_Attic_Header")

        dg_table(5, 0) = ""
        ' Slots 0 to 4 map straight onto rows 0 to 4. Targets and positions are kept in tenths, so
        ' a raw 125 shows as 12.5. Step numbers are shown as they are.
        For VentCount As Integer = 0 To 4
            dg_table(VentCount, 1) = m_structHK.VentTarget(VentCount) / 10
            dg_table(VentCount, 2) = String.Format("{0:0.0}", m_structHK.VentPosition(VentCount) / 10)
            dg_table(VentCount, 3) = m_structHK.StepNo(VentCount)
        Next
        dg_table(5, 1) = ""
        dg_table(5, 2) = ""
        dg_table(5, 3) = ""
        ' Both branches below blank column 1 of row 6, so only the slot 5 step number survives,
        ' and only outside single-vent mode.
        dg_table(6, 1) = (m_structHK.VentTarget(5)) / 10
        dg_table(6, 3) = (m_structHK.StepNo(5))
        ' In single-vent mode, row 6 shows the slot 5 position, row 8 shows the slot 6 position,
        ' and row 7 stays empty. Any other mode puts slots 5 and 6 on rows 6 and 7 and slot 7 on
        ' row 8.
        If m_enumVentMode = DalnoMex.VentMode.SingleVent Then
            dg_table(6, 1) = ""
            dg_table(6, 2) = String.Format("{0:0.0}", m_structHK.VentPosition(5) / 10)
            dg_table(6, 3) = ""

            dg_table(7, 1) = ""
            dg_table(7, 2) = ""
            dg_table(7, 3) = ""

            dg_table(8, 1) = ""
            dg_table(8, 2) = String.Format("{0:0.0}", m_structHK.VentPosition(6) / 10)
            dg_table(8, 3) = ""
        Else
            dg_table(6, 1) = ""
            dg_table(6, 2) = String.Format("{0:0.0}", m_structHK.VentPosition(5) / 10)

            dg_table(7, 1) = ""
            dg_table(7, 2) = String.Format("{0:0.0}", m_structHK.VentPosition(6) / 10)
            dg_table(7, 3) = m_structHK.StepNo(6)

            dg_table(8, 1) = ""
            dg_table(8, 2) = String.Format("{0:0.0}", m_structHK.VentPosition(7) / 10)
            dg_table(8, 3) = ""

        End If
    End Sub

End Class
