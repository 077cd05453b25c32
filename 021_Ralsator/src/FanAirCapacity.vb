' Holds the air capacity of up to 30 fans, one slot per fan relay from 65 to 94, and moves it
' between the controller buffer and a two-column grid for table versions 5 and later.
' SetRowsAndColsNum must run before the grid methods. It lists the fan relays it finds in the
' relay layout into fan_relays and sets the row count, and when it finds none it sets do_not_open
' so the grid is refused. Rows show capacities in the display unit. Edits are checked against
' help_array and converted back by UpdateStruct.
Option Strict Off
Imports SolnoLio
Imports DalnoMex
Public Class FanAirCapacity
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Slot i belongs to relay 65 + i, and both AirCap and CapacityData rely on this offset.
    ''' </summary>
    Dim fan_capacity(29) As Single
    Dim fan_relays(29) As Relays
    ''' <summary>
    ''' SetRowsAndColsNum sets this when no fan relay is in the layout, and DisplayDataGridVer5 then
    ''' shows a message and returns False.
    ''' </summary>
    Dim do_not_open As Boolean = False
    Sub New()
        MyBase.New
        m_intTableCommandID = 66
        _ShowColumnsHeader = True

        enable_send_to = True

    End Sub
    ''' <summary>
    ''' The Single is rounded to a whole number, and a relay outside 65 to 94 falls outside the
    ''' array.
    ''' </summary>
    Default ReadOnly Property AirCap(ByVal relay_number As Integer) As Integer
        Get
            Return CType(fan_capacity(relay_number - 65), Integer)
        End Get
    End Property
    ''' <summary>
    ''' Each fan's air capacity by its relay (65 to 94), as the controller's program configuration
    ''' keeps it (cProgramConfigData.FansCapacity).
    ''' </summary>
    Public ReadOnly Property CapacityData As List(Of ControllerFanAirCapacityData)
        Get
            Return fan_capacity.Select(Function(cap, i) New ControllerFanAirCapacityData With {.DeviceID = 65 + i, .AirCapacity = cap}).ToList()
        End Get
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Versions below 5 copy nothing.
        If Table_Version < 5 Then
        Else
            CopyDataVer5(data_direction)

        End If

    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim intCurrentPosition As Integer
        Dim idx As Integer = 0

        Dim intStructSize As Integer = m_intTotalTableDataSize

        ' Each capacity is a 4-byte Single, so positions 1, 5, 9 and so on go to slots 0, 1, 2 and
        ' so on, and the table's total data size sets how many slots are copied.
        For intCurrentPosition = 1 To intStructSize Step 4
            ElementConverter(conv_buf, fan_capacity(idx), data_direction, intCurrentPosition)

            idx = idx + 1

        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DataGridDisplay) As Boolean
        If Table_Version < 5 Then
        Else
            Return DisplayDataGridVer5(dg_display)
        End If

    End Function
    Private Function DisplayDataGridVer5(ByRef dg_display As DataGridDisplay) As Boolean
        Dim i As Integer

        ' The flag comes from SetRowsAndColsNum, which must have run before this.
        If Not do_not_open Then

            dg_display.CaptionText = m_strTableCaption

            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Fan").ToString
            If CapacityUnit = CapcityUnits.cfm Then
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Fan_Cap1").ToString
            Else
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Fan_Cap2").ToString
            End If

            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            dg_display.ColumnFormat(1) = "{0:0}"
            Return True
        Else
            MessageBox.Show(Language("PP_Massage_Levels1") + vbCrLf + Language("PP_Massage_Levels2"), Language(Me.m_strTableName))

            Return False
        End If

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Dim i, j As Integer
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 0
        If Table_Version >= 5 Then
            If _RelaysLayout IsNot Nothing Then
                ' Each relay number is looked up in the layout through SearchedValue and
                ' FindItemInArray, and every hit adds a row and is stored in fan_relays at the
                ' index that increase(j) returns.
                For i = 65 To 94
                    SearchedValue = i
                    If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) Then
                        m_intTableTotalRows += 1
                        fan_relays(increase(j)) = CType(i, Relays)

                    End If
                Next
            End If
            ' With no layout, or no fan relay in it, the table has no rows and is flagged not to
            ' open.
            If m_intTableTotalRows = 0 Then do_not_open = True
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DataGridTable)
        If Table_Version < 5 Then
        Else
            UpdateDataGridVer5(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer5(ByRef dg_table As DataGridTable)
        Dim i As Integer
        ' The capacity slot is the relay's value less this base, less one, and rows exist only
        ' when a layout was found, so in practice the layout base applies.
        Dim j As Relays = Relays.RADIANT8IGNITION
        If _RelaysLayout IsNot Nothing Then j = Relays.RADIANT16IGNITION

        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0, -1) = GetRelayLanguageString(CInt(fan_relays(i)))
            ' Capacities are stored in transmit units and converted for display here, and
            ' UpdateStructVer5 applies the reverse conversion.
            dg_table(i, 1, -1) = CapacityToView(fan_capacity(fan_relays(i) - j - 1))

        Next

        UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DataGridTable, ByRef dg_display As DataGridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version < 5 Then
        Else
            UpdateStructVer5(dg_table, dg_display)
        End If

    End Sub
    Private Sub UpdateStructVer5(ByVal dg_table As DataGridTable, ByVal dg_display As DataGridDisplay)
        Dim i As Integer
        Dim j As Relays = Relays.RADIANT8IGNITION
        If _RelaysLayout IsNot Nothing Then j = Relays.RADIANT16IGNITION

        For i = 0 To m_intTableTotalRows - 1

            ' Every row is written back, edited or not, through the same relay-to-slot mapping
            ' used to fill the grid.
            fan_capacity(fan_relays(i) - j - 1) = CapacityToTransmit(CSng(dg_table(i, 1, -1)))

        Next


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DataGridTable)
        If Table_Version < 5 Then
        Else
            ValueValidationVer5(row_num, col_num, dg_table)

        End If

    End Sub
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DataGridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim value As Object = dg_table(row_num, col_num, -1)

        If value.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End If

        If CheckMinus(value) = False Or Not IsNumeric(value) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End If

        ' The upper limit depends on the display unit because the cell holds a converted value.
        If CapacityUnit = CapcityUnits.cfm Then
            max = 999999
        Else
            max = 588581
        End If
        min = 0

        If Not CheckMinMaxValue(value, min, max) Then
            ShowMinMaxMsg(CStr(Language("PP_Message5")), min, max)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End If

        ' Only an accepted value becomes the fallback for later reverts.
        help_array(row_num, col_num) = value

    End Sub

End Class
