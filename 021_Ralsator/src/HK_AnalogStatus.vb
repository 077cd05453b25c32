' Holds analog status bytes for two table layouts, moves them between the shared conv_buf buffer
' and a structure chosen by table version, and fills a read-only grid of eight rows by three
' columns with each analog output's number, function and percent value. CopyData and
' ConvertDataFromStructureToDataTable both branch on Table_Version: version 4 uses analog_status,
' version 9 uses analog_statusVer9, and any other version does nothing. The grid fill reads the
' row and column counts set by SetRowsAndColsNum. The constructor sizes both structures' arrays
' before any copy can touch them.
Option Explicit On
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Version 9 layout: the same fields as AnalogStatus_Struct, in the same order, plus the eight
''' V_out bytes.
''' </summary>
Friend Structure AnalogStatusVer9_Struct
    Public v_speed() As Byte
    Public light() As Byte
    Public stir_speed() As Byte
    Public out() As Byte
    Public V_out() As Byte

    ''' <summary>
    ''' ReDim takes upper bounds, so the sizes are 4, 4, 2, 8 and 8, or 26 bytes in all;
    ''' CopyDataVer9's loop bounds must match them.
    ''' </summary>
    Public Sub Initialize()
        ReDim v_speed(3)
        ReDim light(3)
        ReDim stir_speed(1)
        ReDim out(7)
        ReDim V_out(7)
    End Sub
End Structure

Friend Structure AnalogStatus_Struct
    Public v_speed() As Byte
    Public light() As Byte
    Public stir_speed() As Byte
    Public out() As Byte

    ''' <summary>
    ''' Sizes 4, 4, 2 and 8 give 20 bytes, matching CopyDataVer4's loop bounds.
    ''' </summary>
    Public Sub Initialize()
        ReDim v_speed(3)
        ReDim light(3)
        ReDim stir_speed(1)
        ReDim out(7)
    End Sub
End Structure

Public Class HK_AnalogStatus
    Inherits cPlatinumTable

#Region "Constants"

#End Region

#Region "Structs"
    Private analog_status As AnalogStatus_Struct           'struct
    Private analog_statusVer9 As AnalogStatusVer9_Struct           'struct
    '----------------------------------------------------------------------------------------------------------------------------------------------------

#End Region
#Region "Classes variables"

#End Region

#Region "Properties"

#End Region

#Region "Construction / Destruction"

    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 131
        _ShowColumnsHeader = True
        ' The array fields start as Nothing, so both Initialize calls must run before CopyData
        ' indexes them.
        analog_status.Initialize()
        analog_statusVer9.Initialize()
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' copy data that was read from com port to/from structure
    ''' </summary>
    ''' <param name="data_direction">Direction of copy</param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only versions 4 and 9 are handled; for any other version neither the structures nor
        ' conv_buf are touched.
        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        ElseIf Table_Version = 9 Then
            CopyDataVer9(data_direction)

        End If

    End Sub

    ''' <summary>
    ''' copy data that was read from com port to/from structure VER4
    ''' </summary>
    ''' <param name="data_direction">Direction of copy</param>
    ''' <remarks></remarks>
    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)

        Dim index As Integer = 0
        ' The loop order fixes the order of fields in conv_buf: v_speed, light, stir_speed, out.
        ' The same item_num, starting at 1, is handed to every call, and index is not used.
        Dim item_num As Integer = 1

        For i As Integer = 0 To 3
            Utilities.ElementConverterA(conv_buf, analog_status.v_speed(i), data_direction, item_num)
        Next
        For i As Integer = 0 To 3
            Utilities.ElementConverterA(conv_buf, analog_status.light(i), data_direction, item_num)
        Next
        For i As Integer = 0 To 1
            Utilities.ElementConverterA(conv_buf, analog_status.stir_speed(i), data_direction, item_num)
        Next
        For i As Integer = 0 To 7
            Utilities.ElementConverterA(conv_buf, analog_status.out(i), data_direction, item_num)
        Next

    End Sub

    ''' <summary>
    ''' copy data that was read from com port to/from structure VER9
    ''' </summary>
    ''' <param name="data_direction">Direction of copy</param>
    ''' <remarks></remarks>
    Private Sub CopyDataVer9(ByVal data_direction As DataDirection)

        Dim index As Integer = 0
        Dim item_num As Integer = 1

        For i As Integer = 0 To 3
            Utilities.ElementConverterA(conv_buf, analog_statusVer9.v_speed(i), data_direction, item_num)
        Next
        For i As Integer = 0 To 3
            Utilities.ElementConverterA(conv_buf, analog_statusVer9.light(i), data_direction, item_num)
        Next
        For i As Integer = 0 To 1
            Utilities.ElementConverterA(conv_buf, analog_statusVer9.stir_speed(i), data_direction, item_num)
        Next
        For i As Integer = 0 To 7
            Utilities.ElementConverterA(conv_buf, analog_statusVer9.out(i), data_direction, item_num)
        Next
        ' V_out comes last, after the 20 bytes laid out as in version 4.
        For i As Integer = 0 To 7
            Utilities.ElementConverterA(conv_buf, analog_statusVer9.V_out(i), data_direction, item_num)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        ' Column 0 is the output number, column 1 its function and column 2 its value.
        dg_display.TheDataGrid.Columns(0).HeaderText = CType(Language("HK_ScalesAndFeedNo"), String)
        dg_display.TheDataGrid.Columns(1).HeaderText = CType(Language("PP_Function"), String)
        dg_display.TheDataGrid.Columns(2).HeaderText = CType(Language("PP_Analog Output"), String)

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        Return True
    End Function

    ''' <summary>
    ''' set rows and columns numbers
    ''' </summary>
    ''' <remarks>sets m_intTableTotalColumns and m_intTableTotalRows</remarks>
    Public Overrides Sub SetRowsAndColsNum()
            ' One row for each of the eight analog outputs, matching the eight out bytes.
            m_intTableTotalColumns = 3 : m_intTableTotalRows = 8
    End Sub

    ''' <summary>
    ''' Update datagrid table with cells values 
    ''' </summary>
    ''' <param name="dg_table">datagridTable object</param>
    ''' <remarks>The update of the datagrid is unidirect </remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
        ElseIf Table_Version = 9 Then
            UpdateDataGridVer9(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Update datagrid table with cells values VER4 
    ''' </summary>
    ''' <param name="dg_table">datagridTable object</param>
    ''' <remarks>The update of the datagrid is unidirect </remarks>
    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim j As Integer
        Dim lstAnalogOutputs As New List(Of Analog_Outputs)

        ' Every cell gets the dash placeholder first, so any cell the later loops skip still shows
        ' dashes.
        For i = 0 To m_intTableTotalRows - 1
            For j = 0 To m_intTableTotalColumns - 1
                dg_table(i, j) = "-----"
            Next
        Next

        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = (i + 1)
        Next

        ' Row i's label comes from element i of m_arrayAnalogOutputs, looked up as
        ' "PP_AnalogOutput" plus the enum name. The next loop reads entries 0 to 7, so the array
        ' needs at least eight entries.
        For i = 0 To m_arrayAnalogOutputs.Length - 1
            lstAnalogOutputs.Add(CType(m_arrayAnalogOutputs(i), Analog_Outputs))
            dg_table(i, 1) = Language("PP_AnalogOutput" & lstAnalogOutputs(i).ToString)
        Next
        For i = 0 To 7
            ' An EMPTY output keeps the dashes in the value column. Otherwise the raw byte is
            ' shown as a percent; for example, out(2) = 45 gives "45%".
            If lstAnalogOutputs(i) <> Analog_Outputs.EMPTY Then

                dg_table(i, 2) = CStr(analog_status.out(i)) & "%"

            End If
        Next
    End Sub
    ''' <summary>
    ''' Update datagrid table with cells values VER9
    ''' </summary>
    ''' <param name="dg_table">datagridTable object</param>
    ''' <remarks>The update of the datagrid is unidirect </remarks>
    Private Sub UpdateDataGridVer9(ByRef dg_table As datagridTable)
        Dim ix As Integer, jx As Integer
        Dim lstAnalogOutputs As New List(Of Analog_Outputs)

        For ix = 0 To m_intTableTotalRows - 1
            For jx = 0 To m_intTableTotalColumns - 1
                dg_table(ix, jx) = "-----"
            Next
        Next

        For ix = 0 To m_intTableTotalRows - 1
            dg_table(ix, 0) = (ix + 1)
        Next

        ' Version 9 skips the first array element, so row ix takes element ix + 1. A nine-entry
        ' array therefore fills rows 0 to 7, and the loop below needs at least nine entries.
        For ix = 0 To m_arrayAnalogOutputs.Length - 2
            lstAnalogOutputs.Add(CType(m_arrayAnalogOutputs(ix + 1), Analog_Outputs))
            dg_table(ix, 1) = Language("PP_AnalogOutput" & lstAnalogOutputs(ix).ToString)
        Next
        For ix = 0 To 7
            If lstAnalogOutputs(ix) <> Analog_Outputs.EMPTY Then

                ' The value column shows out for version 9 too; V_out is copied but not displayed
                ' here.
                dg_table(ix, 2) = CStr(analog_statusVer9.out(ix)) & "%"

            End If
        Next
    End Sub

#End Region

End Class
