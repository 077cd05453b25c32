' Controller calibration tables are defined here, each deriving from cPlatinumProTable and
' identified by the command ID set in its constructor. CopyData moves each field to or from
' conv_buf in a fixed order, and that order is the table's buffer layout. SetRowsAndColsNum sizes
' the grid. ConvertDataFromStructureToDataTable fills the grid cells from the fields, and
' PrepareGridForDisplay sets headers, alignment, number formats and read-only columns.
' FeedCalibration and WaterCalibration take their sizes from device-group counts, so the code that
' sets those counts must run before the grid is sized.
Imports DalnoMex
Imports System.Windows.Forms
Public Class WindCalibration
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds the device ID, direction and factor exchanged with the controller; only direction and
    ''' factor reach the grid.
    ''' </summary>
    Private water_calib As WindCalibration_Struct

    Public Sub New()
        m_intTableCommandID = 228

    End Sub
    ''' <summary>
    ''' The three ElementConverterA calls run in the same order whichever direction is passed, so
    ''' reordering them changes which buffer bytes each field maps to.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim array_dimms As Integer = 1
        Utilities.ElementConverterA(conv_buf, water_calib.DeviceID, data_direction, array_dimms)

        Utilities.ElementConverterA(conv_buf, water_calib.Direction, data_direction, array_dimms)
        Utilities.ElementConverterA(conv_buf, water_calib.Factor, data_direction, array_dimms)
    End Sub
    ''' <summary>
    ''' Every column and the grid itself are read-only, so this table only displays values.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Direction")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Factor")

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ' Both value cells in row 0 use a no-decimal format, so a factor with a fraction shows
        ' rounded.
        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(0, 2) = "{0:0}"

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True
        Return True
    End Function
    ''' <summary>
    ''' One row and three columns: a label, then direction, then factor.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 3
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("PP_Wind_Direction")
        dg_table(0, 1) = water_calib.Direction
        dg_table(0, 2) = water_calib.Factor
        UpdateHelpArray(dg_table)
    End Sub
End Class
Public Class FeedCalibration
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Has one element per silo, sized in InitializeTable; element n-1 fills grid column n.
    ''' </summary>
    Private m_structFeedCalibration() As FeedCalibration_Struct

    Private Structure FeedCalibration_Struct
        Public System As Byte
        Public Amount As Single
    End Structure
    Private NumOfSilos As Byte

    Public Sub New()
        m_intTableCommandID = 47
        _ShowColumnsHeader = True
        m_boolShowVentPanel = True
        m_boolReadTableSizeFromController = True

    End Sub
    ''' <summary>
    ''' NumOfSilos comes from the "Feed" relay group when MemoryVersion is 17 or more, otherwise
    ''' from the "Silo" analog group. If the count is 0, NumOfSilos - 1 is the Integer -1, so ReDim
    ''' gives an empty array and every per-silo loop does nothing. The vent panel text is set first
    ''' and then dropped for KILO_BULLS controllers.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        If MemoryVersion >= 17 Then
            NumOfSilos = m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay)
        Else
            NumOfSilos = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.Analog)
        End If
        ReDim m_structFeedCalibration(NumOfSilos - 1)
        SetVentPanelProperties()
        If m_enumPlatinumType = ControllerTypes.KILO_BULLS Then
            m_boolShowVentPanel = False
            Utilities.DisposeObject(m_structVentPanelProperties)
        End If
    End Sub
    ''' <summary>
    ''' Each silo record has three parts: System, a byte held only in the local amnt, and Amount.
    ''' Version 1 puts System first; version 2 and every later version put Amount first. The amnt
    ''' byte keeps the later fields at their offsets and starts at zero on every call.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim array_dimms As Integer = 1
        Dim amnt As Byte
        Dim i As Integer
        Select Case Me.Table_Version
            Case 1
                For i = 0 To NumOfSilos - 1
                    Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(i).System, data_direction, array_dimms)
                    Utilities.ElementConverterA(conv_buf, amnt, data_direction, array_dimms)
                    Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(i).Amount, data_direction, array_dimms)
                Next
            Case 2
                For i = 0 To NumOfSilos - 1
                    Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(i).Amount, data_direction, array_dimms)
                    Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(i).System, data_direction, array_dimms)
                    Utilities.ElementConverterA(conv_buf, amnt, data_direction, array_dimms)
                Next
            Case Else
                For i = 0 To NumOfSilos - 1
                    Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(i).Amount, data_direction, array_dimms)
                    Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(i).System, data_direction, array_dimms)
                    Utilities.ElementConverterA(conv_buf, amnt, data_direction, array_dimms)
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Row 1 of each silo column gets three decimals, and only column 0 is marked read-only here.
    ''' With 4 silos, columns 1 to 4 are headed "1" to "4".
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer = 0
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Feed")
        For i = 1 To NumOfSilos
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(i).HeaderText = i
            dg_display.CellFormat(1, i) = "{0:0.000}"
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' Formats column 1 of rows 2 and 3, and of rows 4 to NumOfSilos-1 when Table_Version is 3 or
    ''' more. KILO_BULLS controllers get no number formats.
    ''' </summary>
    Private Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        If m_enumPlatinumType <> ControllerTypes.KILO_BULLS Then
            dg_display.CellFormat(2, 1) = "{0:0.000}"
            dg_display.CellFormat(3, 1) = "{0:0.000}"

            If Me.Table_Version >= 3 Then
                For n As Byte = 4 To CByte(NumOfSilos - 1)
                    dg_display.CellFormat(n, 1) = "{0:0.000}"
                Next
            End If

        End If
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' Row 0 shows the method, found by using System as an index into List_Sys: 0 is pulse, 1 is
    ''' time and 2 is current sense. KILO_BULLS controllers drop the third entry, so only 0 and 1
    ''' map there. Row 1 shows Amount passed through WeightToViewNoFormat.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        Dim List_Sys As New List(Of String)(New String() {Language("PP_Pulse"), Language("PP_Time"), Language("RelayCardTypeNames_CURRENT_SENSE")})
        If m_enumPlatinumType = ControllerTypes.KILO_BULLS Then
            List_Sys.Remove(Language("RelayCardTypeNames_CURRENT_SENSE"))
        End If
        dg_table(0, 0) = Language("PP_Method")
        dg_table(1, 0) = Language("PP_Factor")

        For n As Integer = 1 To NumOfSilos
            dg_table(0, n) = List_Sys(m_structFeedCalibration(n - 1).System)
            dg_table(1, n) = WeightToViewNoFormat(m_structFeedCalibration(n - 1).Amount)
        Next

    End Sub

    ''' <summary>
    ''' Builds a fixed two-feed layout down column 0. Rows 0-1 hold the count method and rows 2-3
    ''' the factors, each labelled by whether that feed's System is 0. The two-entry List_Sys means
    ''' System must be 0 or 1 here.
    ''' </summary>
    Private Sub UpdateDataGrid(ByRef dg_table As datagridTable)

        Dim List_Sys As Object() = {Language("PP_Pulse"), Language("PP_Time")}

        dg_table.AddData(Language("PP_Feed") & " 1 " & Language("PP_CountMethod"), 0, 0)

        dg_table.AddData(Language("PP_Feed") & " 2 " & Language("PP_CountMethod"), 1, 0)

        If m_structFeedCalibration(0).System = 0 Then
            dg_table.AddData(Language("PP_Feed") & " 1 - " & Language("PP_Service_FeedWater3"), 2, 0)
        Else
            dg_table.AddData(Language("PP_Feed") & " 1 - " & Language("PP_Service_FeedWater4"), 2, 0)
        End If

        If m_structFeedCalibration(1).System = 0 Then
            dg_table.AddData(Language("PP_Feed") & " 2 - " & Language("PP_Service_FeedWater3"), 3, 0)
        Else
            dg_table.AddData(Language("PP_Feed") & " 2 - " & Language("PP_Service_FeedWater4"), 3, 0)
        End If

        dg_table(0, 1) = List_Sys(m_structFeedCalibration(0).System)
        dg_table(1, 1) = List_Sys(m_structFeedCalibration(1).System)

        If m_enumPlatinumType <> ControllerTypes.KILO_BULLS Then
            dg_table(2, 1) = WeightToViewNoFormat(m_structFeedCalibration(0).Amount)
            dg_table(3, 1) = WeightToViewNoFormat(m_structFeedCalibration(1).Amount)
        End If

        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Two rows (method and factor) plus one column per silo, so this gives a single column until
    ''' InitializeTable has set NumOfSilos.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 2
        m_intTableTotalColumns = NumOfSilos + 1
    End Sub

    ''' <summary>
    ''' Clears any cycle helper strings and shows a three-line info text; InitializeTable then
    ''' disposes this for KILO_BULLS controllers.
    ''' </summary>
    Protected Overrides Sub SetVentPanelProperties()

        m_structVentPanelProperties.CycleHelperStrings.Clear()
        m_structVentPanelProperties.ShowInfoHelper = True
        m_structVentPanelProperties.InfoHelperString = Language("PP_FeedCalibrationLowerTextRow1") & vbCrLf & Language("PP_FeedCalibrationLowerTextRow2") & vbCrLf & Language("PP_FeedCalibrationLowerTextRow3") & vbCrLf

    End Sub

    ''' <summary>
    ''' Only rows other than 0 and 1 go through the checks. Empty, non-numeric or CheckMinus-failing
    ''' input is replaced from help_array. Rows 2 and 3 accept 0 to 999, and an accepted value
    ''' becomes the new help_array fallback for that cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0

        Dim value As Object = dg_table(row_num, col_num)

        If Not (row_num = 0 Or row_num = 1) Then
            If value.ToString() = "" Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            ElseIf (Utilities.CheckMinus(value) = False) Or (Not IsNumeric(value)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                Select Case row_num

                    Case 2, 3
                        min = 0
                        max = 999
                End Select

                If (Utilities.CheckMinMaxValue(value, min, max) = False) Then
                    Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = value
                End If

            End If
        End If

    End Sub
End Class
Public Class FeedLineCalibration
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Four Int16 values, exchanged in declaration order, which is also the grid row order 0 to 3.
    ''' </summary>
    Private m_structFeedCalibration As FeedLineCalibration_Struct

    Private Structure FeedLineCalibration_Struct
        Public FeedUp1 As Int16
        Public FeedDown1 As Int16
        Public FeedUp2 As Int16
        Public FeedDown2 As Int16
    End Structure

    Public Sub New()

        m_intTableCommandID = 235
        _ShowColumnsHeader = True

    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim array_dimms As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structFeedCalibration.FeedUp1, data_direction, array_dimms)
        Utilities.ElementConverterA(conv_buf, m_structFeedCalibration.FeedDown1, data_direction, array_dimms)
        Utilities.ElementConverterA(conv_buf, m_structFeedCalibration.FeedUp2, data_direction, array_dimms)
        Utilities.ElementConverterA(conv_buf, m_structFeedCalibration.FeedDown2, data_direction, array_dimms)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer = 0

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_FeedLine_Header0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_FeedLine_Header1")

        ' Relies on SetRowsAndColsNum having set four rows, so each value cell in column 1 shows
        ' as a whole number.
        For i = 0 To m_intTableTotalRows - 1
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("PP_FeedLine_1")
        dg_table(1, 0) = Language("PP_FeedLine_2")
        dg_table(2, 0) = Language("PP_FeedLine_3")
        dg_table(3, 0) = Language("PP_FeedLine_4")

        dg_table(0, 1) = m_structFeedCalibration.FeedUp1
        dg_table(1, 1) = m_structFeedCalibration.FeedDown1
        dg_table(2, 1) = m_structFeedCalibration.FeedUp2
        dg_table(3, 1) = m_structFeedCalibration.FeedDown2

        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Copies grid column 1 back into the fields by implicit conversion; the 0 to 999 limit in
    ''' ValueValidation keeps accepted values inside Int16.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structFeedCalibration.FeedUp1 = dg_table(0, 1)
        m_structFeedCalibration.FeedDown1 = dg_table(1, 1)
        m_structFeedCalibration.FeedUp2 = dg_table(2, 1)
        m_structFeedCalibration.FeedDown2 = dg_table(3, 1)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalRows = 4
        m_intTableTotalColumns = 2

    End Sub
    ''' <summary>
    ''' Every cell is checked the same way. Blank, non-numeric or CheckMinus-failing text reverts to
    ''' help_array. A number outside 0 to 999 shows the min/max message and reverts, for example
    ''' 1200 reverts while 450 is kept and stored as the new fallback.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0

        Dim value As Object = dg_table(row_num, col_num)

        If value.ToString() = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf (Utilities.CheckMinus(value) = False) Or (Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            min = 0
            max = 999

            If (Utilities.CheckMinMaxValue(value, min, max) = False) Then
                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = value
            End If

        End If


    End Sub

End Class
Public Class WaterCalibration
    Inherits cPlatinumProTable

    ''' <summary>
    ''' One calibration value per water meter, rebuilt on each CopyData in buffer order.
    ''' </summary>
    Private m_listWaterCalib As List(Of Single) = New List(Of Single)()
    Private m_intWaterCalib_Cool As Single
    Private m_intWaterCalib_Fogger As Single

    Private m_intMaxWaterMeterInGroup As Int16

    Public Sub New()

        m_intTableCommandID = 48
        _ShowColumnsHeader = False
        m_boolReadTableSizeFromController = True

    End Sub
    ''' <summary>
    ''' The buffer holds the cool pad value, then one Single per water meter, then the fogger value.
    ''' The meter count is re-read from the device groups on every call and also drives
    ''' SetRowsAndColsNum.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim array_dimms As Integer = 1
        Dim counter As Single

        m_intMaxWaterMeterInGroup = m_objDevicesGroupsManager.MaxDevicesInGroup("WaterMeter", TypeOfIO.Analog)

        Utilities.ElementConverterA(conv_buf, m_intWaterCalib_Cool, data_direction, array_dimms)

        m_listWaterCalib.Clear()

        For i As Integer = 0 To m_intMaxWaterMeterInGroup - 1
            Utilities.ElementConverterA(conv_buf, counter, data_direction, array_dimms)
            m_listWaterCalib.Add(counter)
        Next

        Utilities.ElementConverterA(conv_buf, m_intWaterCalib_Fogger, data_direction, array_dimms)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.ReadOnly = True

        Return DisplayDataGridVer(dg_display)

    End Function

    Private Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_display.CellFormat(i, 1) = "{0:0.000}"
        Next
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' Meters plus two rows for cool pad and fogger, so 3 meters give 5 rows. The count is whatever
    ''' the last CopyData read, and it is 0 before any CopyData.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()


        m_intTableTotalRows = m_intMaxWaterMeterInGroup + 2
        m_intTableTotalColumns = 2
    End Sub

    ''' <summary>
    ''' Grid order differs from buffer order: meters come first, then cool pad, then fogger. After
    ''' each For loop, i is one past the last index; with 3 meters i is 3, so cool pad lands in row
    ''' 3 and fogger in row 4. With no meters the loop sets i to 0 and never runs.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Integer = 0

        For i = 0 To m_intMaxWaterMeterInGroup - 1
            dg_table.Item(i, 0) = Language("PP_service_Water_Com") & " " & (i + 1) & " - " & Language("PP_service_Water_PerPulse_Com")
        Next

        dg_table.Item(i, 0) = Language("PP_service_Water_CoolPad_Com") & " - " & Language("PP_service_Water_PerPulse_Com")
        i += 1
        dg_table.Item(i, 0) = Language("PP_service_Water_Fogger_Com") & " - " & Language("PP_service_Water_PerPulse_Com")

        For i = 0 To m_listWaterCalib.Count - 1
            dg_table.Item(i, 1) = m_listWaterCalib(i)
        Next
        ' i now equals the list count left by the loop above, placing the cool pad value right
        ' after the meters.
        dg_table(i, 1) = m_intWaterCalib_Cool
        i += 1
        dg_table.Item(i, 1) = m_intWaterCalib_Fogger

        UpdateHelpArray(dg_table)
    End Sub

End Class
Public Class PotentiometerCalibration
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Sets only the command ID and hides column headers; every other behaviour is inherited.
    ''' </summary>
    Public Sub New()

        m_intTableCommandID = 48
        _ShowColumnsHeader = False

    End Sub

End Class
''' <summary>
''' VBFixedArray(19) declares 20-element arrays (indices 0 to 19) for fixed-length layout. The
''' fields stay Nothing until Initialize is called.
''' </summary>
Friend Structure NippleFlush_Struct
    <VBFixedArray(19)> Public From_T() As Int16
    <VBFixedArray(19)> Public On_T() As Byte
    <VBFixedArray(19)> Public Status() As Byte


    ''' <summary>
    ''' ReDim with upper bound 19 allocates 20 zeroed elements per array, matching the declared
    ''' fixed size.
    ''' </summary>
    Public Sub Initialize()

        ReDim From_T(19)
        ReDim On_T(19)
        ReDim Status(19)
    End Sub

End Structure
