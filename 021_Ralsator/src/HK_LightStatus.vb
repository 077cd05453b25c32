Option Explicit On
Imports System.Runtime.InteropServices
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Read-only status table for the four light relays. Only table version 4 is copied and displayed;
''' other versions leave the struct and grid untouched.
''' </summary>
Public Class HK_LightStatus
	Inherits cPlatinumTable

#Region "Constants"
    ''' <summary>
    ''' Sets the record count and both grid dimensions, giving four rows (one per light) by four
    ''' columns.
    ''' </summary>
    Private Const ARRAY_SIZE As Integer = 4
#End Region

#Region "Structs"
    Private light_status(ARRAY_SIZE - 1) As LightStatus_Struct           'struct
    '----------------------------------------------------------------------------------------------------------------------------------------------------

#End Region
#Region "Classes variables"
    Private _MainScreen As MainScreen
#End Region

#Region "Properties"

#End Region

#Region "Construction / Destruction"

    Public Sub New()
        MyBase.New()

        ' Table command ID 130 identifies this table in the table framework.
        m_intTableCommandID = 130
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matching is by exact type name, so a subclass of MainScreen is not picked up. If several
        ' match, the last one wins.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "MainScreen"
                    _MainScreen = CType(_RelatedObjects(i), MainScreen)
            End Select
        Next
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' copy data that was read from com port to/from structure
    ''' </summary>
    ''' <param name="data_direction">Direction of copy</param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        End If

    End Sub

    ''' <summary>
    ''' copy data that was read from com port to/from structure VER4
    ''' </summary>
    ''' <param name="data_direction">Direction of copy</param>
    ''' <remarks></remarks>
    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)

        Dim index As Integer = 0
        Dim item_num As Integer = 1
        ' Size of one record. The loop steps by it, so it runs once per record, and the data size
        ' must not exceed four records or index passes the array end.
        Dim ValueSize As Integer = Len(light_status(1))

        For i As Integer = 1 To (m_intTotalTableDataSize) Step ValueSize

            ' The order of these three calls must match the field order of each record in the
            ' buffer.
            Utilities.ElementConverterA(conv_buf, light_status(index).I_Old, data_direction, item_num)
            Utilities.ElementConverterA(conv_buf, light_status(index).I_New, data_direction, item_num)
            Utilities.ElementConverterA(conv_buf, light_status(index).I_Now, data_direction, item_num)

            index += 1
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Edits are never written back; UpdateStruct and ValueValidation do nothing.
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = CType(Language("PP_Relay"), String)
        dg_display.TheDataGrid.Columns(2).HeaderText = CType(Language("HK_LightTarget"), String)
        dg_display.TheDataGrid.Columns(3).HeaderText = CType(Language("HK_LightCurrent"), String)

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ColumnHeadersHeight = 35

        Return True
    End Function

    ''' <summary>
    ''' set rows and columns numbers
    ''' </summary>
    ''' <remarks>sets m_intTableTotalColumns and m_intTableTotalRows</remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = ARRAY_SIZE : m_intTableTotalRows = ARRAY_SIZE
    End Sub

    ''' <summary>
    ''' Update datagrid table with cells values 
    ''' </summary>
    ''' <param name="dg_table">datagridTable object</param>
    ''' <remarks>The update of the datagrid is unidirect </remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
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
        Dim arrayLight As Relays() = New Relays() _
    {Relays.LIGHT1, Relays.LIGHT2, Relays.LIGHT3, Relays.LIGHT4}

        ' Placeholders go in first so lights without a relay or analog output still show "-----".
        For i = 0 To m_intTableTotalRows - 1
            For j = 0 To m_intTableTotalColumns - 1
                dg_table(i, j) = "-----"
            Next
        Next

        For i = 0 To arrayLight.Length - 1
            dg_table(i, 0) = GetRelayLanguageString(arrayLight(i))
        Next

        For i = 0 To 3
            ' FindItemInArray compares against SearchedValue, so it must be set before Array.Find.
            Utilities.SearchedValue = 144 + i
            If Array.Find(_RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                ' The language key ends in 0 or 1, from LightRelayStatus.
                dg_table(i, 1) = Language("PP_On_Off" & LightRelayStatus(CType(144 + i, Relays)))
            End If
        Next

        For i = 0 To 3
            If LightAnalogExist(CType(i, Analog_Outputs)) Then
                ' Target shows no decimals and current shows one, e.g. 37.26 gives "37%" and
                ' "37.3%".
                dg_table(i, 2) = String.Format("{0:0}", light_status(i).I_New) & "%"
                dg_table(i, 3) = String.Format("{0:0.0}", light_status(i).I_Now) & "%"
            End If
        Next
    End Sub

    ''' <summary>
    ''' True if any assigned analog output holds the code num + 5, e.g. light 0 looks for 5.
    ''' </summary>
    Private Function LightAnalogExist(ByVal num As Analog_Outputs) As Boolean
        Dim i As Integer
        LightAnalogExist = False

        For i = 0 To m_arrayAnalogOutputs.Length - 1
            If m_arrayAnalogOutputs(i) = num + 5 Then
                LightAnalogExist = True
            End If
        Next

    End Function
    ''' <summary>
    ''' Scans layout slots 1 to 80 (slot 0 is skipped) and uses the first match. Returns 0 when the
    ''' relay is not in the layout.
    ''' </summary>
    Private Function LightRelayStatus(ByVal relay As Relays) As Integer

        Dim i As Integer
        Dim idx As Integer = -1
        For i = 1 To 80
            Dim item As Object = _RelaysLayout(i)
            If item = relay Then
                idx = i
                Exit For
            End If
        Next
        If idx = -1 Then
            LightRelayStatus = 0
            Return LightRelayStatus
        End If

        ' Needs _MainScreen from InitializeTable. ON_STATUS and OFF_WITHOUT_ALARM both count as on
        ' (1); every other status is off (0).
        If _MainScreen.Output(idx) = DalnoMex.RelayStatus.ON_STATUS Or _MainScreen.Output(idx) = DalnoMex.RelayStatus.OFF_WITHOUT_ALARM Then
            LightRelayStatus = 1
        Else
            LightRelayStatus = 0
        End If

    End Function

    ''' <summary>
    ''' Update structure with cells values from datagrid
    ''' </summary>
    ''' <param name="dg_table">Dtagrid Table</param>
    ''' <param name="dg_display">Dtagrid Display object</param>
    ''' <param name="AbortTransmit">usually not in use so left as default = false </param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    ''' <summary>
    ''' Validate that the value in the cell is in limits
    ''' </summary>
    ''' <param name="row_num">Row index</param>
    ''' <param name="col_num">Column index</param>
    ''' <param name="dg_table">datagridTable object</param>
    ''' <remarks>The validation is per cell..
    ''' To undo last change: dg_table.UndoSetCellLastValue(row_num, col_num)
    ''' </remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        'to undo change call dg_table.UndoSetCellLastValue(row_num, col_num)
    End Sub

#End Region

End Class
