' Defines controller parameter tables that sit on the cTable and cPlatinumProTable base classes
' and share one pattern. The constructor picks the table's command ID, SetRowsAndColsNum sizes the
' grid, and CopyData moves the private structure to or from conv_buf in a fixed field order using
' a running arrayCounter that starts at 1. ConvertDataFromStructureToDataTable fills the grid and
' then calls UpdateHelpArray to snapshot it, ValueValidation checks a single edited cell against
' that snapshot, and UpdateStruct writes the grid back into the structure. In FeederAndDrinkers,
' the column flags are set only in SetRowsAndColsNum and read by every later grid method, so that
' call has to come first.
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView
Imports DalnoMex
Imports SolnoLio.cTable
Imports DevicesGroupsManager
Imports System.Runtime.InteropServices
Partial Public Class NippleFlush

    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Holds three parallel 20-entry arrays (start time, on time, status), one entry per grid row;
    ''' Initialize runs in the constructor so the arrays exist before CopyData or any grid method
    ''' uses them.
    ''' </summary>
    Dim nipple_flush As NippleFlush_Struct
    ''' <summary>
    ''' Display strings for the status column, where the list index is the numeric Status code
    ''' stored in the structure.
    ''' </summary>
    Dim m_listStrCombo As New List(Of String)

    Sub New()
        MyBase.New()
        m_intTableCommandID = 139
        _ShowColumnsHeader = True
        nipple_flush.Initialize()
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The order Stop, Auto, Manual fixes the code mapping to 0, 1 and 2; UpdateDataGridVer
        ' relies on it when it indexes this list.
        m_listStrCombo.AddRange({Language.Item("PP_Stop"), Language.Item("PP_Auto"), Language.Item("PP_Manual")})
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        CopyDataVer(data_direction)
    End Sub

    ''' <summary>
    ''' The buffer layout is column-major: all 20 From_T values, then all 20 On_T values, then all
    ''' 20 Status values, with ElementConverterA advancing arrayCounter each time; reading and
    ''' writing use the same sequence, so both directions share the layout.
    ''' </summary>
    Private Sub CopyDataVer(data_direction As DataDirection)
        Dim arrayCounter As Integer = 1
        Dim k As Integer

        For k = 0 To 19
            Utilities.ElementConverterA(conv_buf, nipple_flush.From_T(k), data_direction, arrayCounter)
        Next

        For k = 0 To 19
            Utilities.ElementConverterA(conv_buf, nipple_flush.On_T(k), data_direction, arrayCounter)
        Next

        For k = 0 To 19
            Utilities.ElementConverterA(conv_buf, nipple_flush.Status(k), data_direction, arrayCounter)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayDataGridVer(dg_display)
    End Function

    Private Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean
        Dim k As Byte
        For k = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_StartTime")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_OnTimeMinute")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Status")
        ' Column 2 is shown as a dropdown, and each row then gets the three status strings in code
        ' order.
        dg_display.ColumnPresentation(2) = New DataGridViewComboBoxCell
        For k = 0 To m_intTableTotalRows - 1
            dg_display.ComboCellList(k, 2) = m_listStrCombo(0)
            dg_display.ComboCellList(k, 2) = m_listStrCombo(1)
            dg_display.ComboCellList(k, 2) = m_listStrCombo(2)
        Next

        ' Column 0 carries a start time, and column 1 carries a whole number of minutes.
        dg_display.ColumnFormat(0) = "{0:00:00}"
        dg_display.ColumnFormat(1) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 3
        m_intTableTotalRows = 20

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        UpdateDataGridVer(dg_table)
    End Sub

    Private Sub UpdateDataGridVer(ByRef dg_table As datagridTable)
        Dim k As Integer
        For k = 0 To m_intTableTotalRows - 1
            Try
                ' Per-row Try: if a Status code has no entry in m_listStrCombo, the lookup throws
                ' and only that row's status cell is left unset; the time cells were already
                ' written and the loop continues.
                dg_table(k, 0) = Utilities.FromNumToTime(nipple_flush.From_T(k))
                dg_table(k, 1) = nipple_flush.On_T(k)
                dg_table(k, 2) = m_listStrCombo(nipple_flush.Status(k))
            Catch ex As Exception

            End Try
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer(dg_table, dg_display)
    End Sub

    Private Sub UpdateStructVer(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim k As Integer
        For k = 0 To m_intTableTotalRows - 1
            nipple_flush.From_T(k) = Utilities.FromTimeToNum(dg_table(k, 0))
            nipple_flush.On_T(k) = dg_table(k, 1)
            ' Status is taken from dg_display rather than dg_table, so the value comes from the
            ' combo column of the display object.
            nipple_flush.Status(k) = dg_display(k, 2)
        Next

    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationVer(row_num, col_num, dg_table)

    End Sub
End Class

''' <summary>
''' Day-based feeder and drinker settings: 10 records, each holding a day plus a feeder position,
''' feed-line height and drink-line height; columns appear only when their output device groups are
''' connected.
''' </summary>
Public Class FeederAndDrinkers
    Inherits cPlatinumProTable
    Const ARRAY_SIZE As Integer = 10
    Dim feeder_drinkers(ARRAY_SIZE - 1) As FeederAndDrinkers_Struct
    Protected feeder_position As Boolean = False
    Protected feeder_line As Boolean = False
    Protected drinker_line As Boolean = False
    Protected do_not_open As Boolean

    Sub New()
        m_intTableCommandID = 137
        _ShowColumnsHeader = True
    End Sub

    ''' <summary>
    ''' Headers are assigned in a fixed order after the Day column: feeder position, then feed line,
    ''' then drink line, each one only if its flag is set. The cm/other LengthUnit check only
    ''' selects which language key is used for a line header.
    ''' </summary>
    Public Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Day")
        Dim k As Integer = 1
        If feeder_position Then
            dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Feeder_And_Drinkers0")
            k += 1
        End If

        If feeder_line Then
            If LengthUnit = LengthUnits.cm Then
                dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Feeder_And_Drinkers3")
            Else
                dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Feeder_And_Drinkers1")
            End If
            k += 1
        End If
        If drinker_line Then
            If LengthUnit = LengthUnits.cm Then
                dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Feeder_And_Drinkers4")
            Else
                dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Feeder_And_Drinkers2")
            End If
            k += 1
        End If
        ' The format is chosen by matching header text: Day and feeder position are whole numbers,
        ' and any other column, which here means a line height, shows one decimal.
        For k = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
            If dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Day") Or dg_display.TheDataGrid.Columns(k).HeaderText = Language.Item("PP_Feeder_And_Drinkers0") Then
                dg_display.ColumnFormat(k) = "{0:0}"
            Else
                dg_display.ColumnFormat(k) = "{0:0.0}"
            End If
        Next

        Return True
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer(data_direction)
    End Sub

    ''' <summary>
    ''' Each record is packed in the order day, feeder, dummy, drinker, feed_line. This differs from
    ''' the grid column order, where the feed line comes before the drinker. The dummy field is
    ''' converted so that the record's positions stay intact.
    ''' </summary>
    Private Sub CopyDataVer(ByVal data_direction As DataDirection)

        Dim arrayCounter As Integer = 1
        Dim k As Integer

        For k = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverterA(conv_buf, feeder_drinkers(k).day, data_direction, arrayCounter)
            Utilities.ElementConverterA(conv_buf, feeder_drinkers(k).feeder, data_direction, arrayCounter)
            Utilities.ElementConverterA(conv_buf, feeder_drinkers(k).dummy, data_direction, arrayCounter)
            Utilities.ElementConverterA(conv_buf, feeder_drinkers(k).drinker, data_direction, arrayCounter)
            Utilities.ElementConverterA(conv_buf, feeder_drinkers(k).feed_line, data_direction, arrayCounter)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayDataGridVer(dg_display)
    End Function

    ''' <summary>
    ''' Feeder position, feed line and drink line each add a column only when both groups of their
    ''' pair (open/close or up/down) have at least one connected output device.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = ARRAY_SIZE
        m_intTableTotalColumns = 0

        Dim rtn As Boolean = m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeederWindowOpen", TypeOfIO.Output)
        rtn = rtn And m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeederWindowClose", TypeOfIO.Output)
        If rtn Then
            m_intTableTotalColumns += 1
            feeder_position = True
        End If

        rtn = m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeedLineUp", TypeOfIO.Output)
        rtn = rtn And m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeedLineDown", TypeOfIO.Output)
        If rtn Then
            m_intTableTotalColumns += 1
            feeder_line = True
        End If


        rtn = m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("DrinkLineUp", TypeOfIO.Output)
        rtn = rtn And m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("DrinkLineDown", TypeOfIO.Output)
        If rtn Then
            m_intTableTotalColumns += 1
            drinker_line = True
        End If

        ' The Day column is added only if some other column exists. Otherwise the grid keeps just
        ' the Day column, and do_not_open is set so the display can be closed.
        If m_intTableTotalColumns > 0 Then
            m_intTableTotalColumns += 1 'First column is days
            do_not_open = False
        Else
            m_intTableTotalColumns = 1 'First need at list 1 columns and at the end close the display (ONLY DAYS)
            do_not_open = True
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        UpdateDataGridVer(dg_table)
    End Sub

    Private Sub UpdateDataGridVer(ByRef dg_table As datagridTable)

        Dim k As Integer
        Dim arrayCounter As Integer

        For k = 0 To ARRAY_SIZE - 1
            arrayCounter = 1
            dg_table(k, 0) = feeder_drinkers(k).day
            If feeder_position Then
                dg_table(k, arrayCounter) = feeder_drinkers(k).feeder
                arrayCounter += 1
            End If
            If feeder_line Then
                ' Line heights are stored in tenths, so a stored 125 shows as 12.5. The running
                ' column index follows the same order as the headers.
                dg_table(k, arrayCounter) = feeder_drinkers(k).feed_line / 10
                arrayCounter += 1
            End If
            If drinker_line Then
                dg_table(k, arrayCounter) = feeder_drinkers(k).drinker / 10
            End If
        Next

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer(dg_table, dg_display)
    End Sub

    Private Sub UpdateStructVer(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim k As Integer
        Dim t As Integer
        For k = 0 To m_intTableTotalRows - 1
            feeder_drinkers(k).day = dg_table(k, 0)
            t = 1
            If feeder_position Then
                feeder_drinkers(k).feeder = dg_table(k, t)
                t += 1
            End If
            If feeder_line Then
                ' ARRAY_SIZE is 10 here, so this reverses the division by 10 in UpdateDataGridVer,
                ' turning 12.5 back into 125. The index t has to advance in the same order as the
                ' display.
                feeder_drinkers(k).feed_line = dg_table(k, t) * ARRAY_SIZE
                t += 1
            End If
            If drinker_line Then
                feeder_drinkers(k).drinker = dg_table(k, t) * ARRAY_SIZE
            End If
        Next


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationVer(row_num, col_num, dg_table)
    End Sub

    ''' <summary>
    ''' Any rejected input restores the cell from help_array, the snapshot taken by UpdateHelpArray,
    ''' so the last accepted value returns. An empty cell, a value failing CheckMinus, or a
    ''' non-numeric value is reverted before any range check.
    ''' </summary>
    Private Sub ValueValidationVer(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim v As Object
        v = dg_table(row_num, col_num)
        If v.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        If MemoryVersion >= 24 And col_num = 0 Then
            If Not Utilities.CheckMinus(v) Or Not IsNumeric(v) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Else
            If Not Utilities.CheckMinus(v) Or Not IsNumeric(v) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If


        End If
        ' Ranges by column: Day is 0..999, or -7..999 when MemoryVersion is 24 or higher; line
        ' heights are 0..999.9.
        Select Case col_num
            Case 0
                If MemoryVersion < 24 Then
                    min = 0
                Else
                    min = -7
                End If

                max = 999
            ' Column 1 means different things depending on the flags. With feeder position present
            ' it is a 0..100 position, so 150 would be rejected; without it, column 1 is a line
            ' height.
            Case 1
                If feeder_position Then
                    min = 0
                    max = 100


                Else
                    min = 0
                    max = 999.9
                End If
            Case 2, 3
                min = 0
                max = 999.9
        End Select

        ' An out-of-range value shows the min/max message and is reverted. An accepted value is
        ' copied into help_array, so it becomes the fallback for the next failed edit.
        If Not Utilities.CheckMinMaxValue(v, min, max) Then
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = v
        End If
    End Sub
End Class


''' <summary>
''' SaveSettings, LoadSettings and RelayCurrentCalibration all use command ID 48 and add no members;
''' they differ only in whether column headers are shown.
''' </summary>
Public Class SaveSettings
    Inherits cPlatinumProTable
    Sub New()
        m_intTableCommandID = 48
        _ShowColumnsHeader = False
    End Sub

End Class

Public Class LoadSettings
    Inherits cPlatinumProTable
    Sub New()
        m_intTableCommandID = 48
        _ShowColumnsHeader = False
    End Sub

End Class

Public Class RelayCurrentCalibration
    Inherits cPlatinumProTable
    Sub New()
        m_intTableCommandID = 48
        _ShowColumnsHeader = True
    End Sub

End Class


''' <summary>
''' Shows the ammonia sensor's factor and PPM range as a read-only label/value grid with three rows.
''' The table size is taken from the controller instead of being fixed here.
''' </summary>
Public Class AmmoniaFactor
    Inherits cPlatinumProTable

    Private Structure structAmmoniaRead
        Dim Factoer As Single
        Dim Min_PPM As Integer
        Dim Max_PPM As Integer
    End Structure
    Private m_structAmmoniaRead As structAmmoniaRead

    Sub New()
        _ShowColumnsHeader = False
        m_intTableCommandID = 227
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    ''' <summary>
    ''' Buffer order is Factoer, Min_PPM, Max_PPM, which is not the display order; the row positions
    ''' in ConvertDataFromStructureToDataTable have to be kept separately.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim arrayCounter As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structAmmoniaRead.Factoer, data_direction, arrayCounter)
        Utilities.ElementConverterA(conv_buf, m_structAmmoniaRead.Min_PPM, data_direction, arrayCounter)
        Utilities.ElementConverterA(conv_buf, m_structAmmoniaRead.Max_PPM, data_direction, arrayCounter)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Values show up to two decimals with no trailing zeros, so 1.25 shows as "1.25" and 3
        ' shows as "3".
        dg_display.ColumnFormat(1) = "{0:0.##}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3
    End Sub

    ''' <summary>
    ''' Column 0 holds the language labels and column 1 the values, in the row order Min_PPM,
    ''' Max_PPM, then the factor.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table.AddData(Language.Item("PP_Amonia_Calib0"), 0, 0)
        dg_table.AddData(Language.Item("PP_Amonia_Calib1"), 1, 0)
        dg_table.AddData(Language.Item("PP_Amonia_Calib2"), 2, 0)

        dg_table.AddData(m_structAmmoniaRead.Min_PPM, 0, 1)
        dg_table.AddData(m_structAmmoniaRead.Max_PPM, 1, 1)
        dg_table.AddData(m_structAmmoniaRead.Factoer, 2, 1)
        MyBase.UpdateHelpArray(dg_table)
    End Sub

End Class
