' Converts a table's data between conv_buf and a typed structure, and lays that data out in a
' read-only grid. TestTemperature owns the full test structure, copies it field by field in
' CopyData, and shows the three temperature sensors. TestHumidity, TestRelays and TestInputOutput
' inherit that structure, the command ID and the copy routine, and override only the grid size,
' the headers and which fields fill each cell. TestDisplayVersion stands apart: it copies seven
' version bytes and shows them as one formatted string. The row loops read the sizes that
' SetRowsAndColsNum stores, and every Table_Version check here acts only for version 1.
Imports System.Windows.Forms
Imports DalnoMex

Public Class TestTemperature
    Inherits cSmartTable

    ''' <summary>
    ''' Holds the decoded values shared by this class and its subclasses, which all read the same
    ''' copied data.
    ''' </summary>
    Protected m_structTest As TestTemp_Struct

    Public Sub New()

        MyBase.New()

        ' The structure's arrays stay Nothing until Initialize sizes them, so CopyData and the
        ' grid loops would fail on indexing without this call.
        m_structTest.Initialize()

        ' Subclasses do not override the constructor, so they also get command ID 22 and share
        ' this payload.
        m_intTableCommandID = 22
        m_boolRefreshTable = True

    End Sub


    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' For any other version nothing is copied and the structure keeps its previous contents.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Every call shares intIndex, which starts at 1, so the order of these calls fixes where each
    ''' field sits in conv_buf and must not be rearranged. It runs temps, relays, Temp3_In_Out,
    ''' analogs, pulses, humidity A2D, humidity, temperature A2Ds, hardware version, then pots.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim bytLoopIndex As Byte
        Dim intIndex As Integer = 1

        ' Each loop bound uses the same constant that Initialize used to size the array, so the
        ' indexes stay in range.
        For bytLoopIndex = 0 To NOF_SMART_TEMP - 1
            Utilities.ElementConverter(conv_buf, m_structTest.temp(bytLoopIndex), data_direction, intIndex, IsBigEndian)
        Next

        For bytLoopIndex = 0 To NOF_SMART_RELAYS - 1
            Utilities.ElementConverter(conv_buf, m_structTest.Relays(bytLoopIndex), data_direction, intIndex, IsBigEndian)
        Next

        Utilities.ElementConverter(conv_buf, m_structTest.Temp3_In_Out, data_direction, intIndex, IsBigEndian)

        For bytLoopIndex = 0 To NOF_SMART_ANALOG - 1
            Utilities.ElementConverter(conv_buf, m_structTest.Analog(bytLoopIndex), data_direction, intIndex, IsBigEndian)
        Next

        For bytLoopIndex = 0 To NOF_SMART_PULSE - 1
            Utilities.ElementConverter(conv_buf, m_structTest.Pulse(bytLoopIndex), data_direction, intIndex, IsBigEndian)
        Next

        Utilities.ElementConverter(conv_buf, m_structTest.Hum_A2D, data_direction, intIndex, IsBigEndian)

        Utilities.ElementConverter(conv_buf, m_structTest.Hum, data_direction, intIndex, IsBigEndian)

        For bytLoopIndex = 0 To NOF_SMART_TEMP_A2D - 1
            Utilities.ElementConverter(conv_buf, m_structTest.Temp_A2D(bytLoopIndex), data_direction, intIndex, IsBigEndian)
        Next

        Utilities.ElementConverter(conv_buf, m_structTest.Hardware_Version, data_direction, intIndex, IsBigEndian)

        For bytLoopIndex = 0 To NOF_SMART_POT - 1
            Utilities.ElementConverter(conv_buf, m_structTest.Pot(bytLoopIndex), data_direction, intIndex, IsBigEndian)
        Next

    End Sub

    ''' <summary>
    ''' Fields are Single or Short, and arrays are sized by the NOF_SMART constants below; assigning
    ''' the structure copies array references, not array contents.
    ''' </summary>
    Protected Structure TestTemp_Struct
        Public temp() As Single
        Public Relays() As Short
        Public Temp3_In_Out As Short
        Public Analog() As Short
        Public Pulse() As Short
        Public Hum_A2D As Short
        Public Hum As Short
        Public Temp_A2D() As Short
        Public Hardware_Version As Short
        Public Pot() As Short

        Public Sub Initialize()
            ReDim temp(NOF_SMART_TEMP - 1)
            ReDim Relays(NOF_SMART_RELAYS - 1)
            ReDim Analog(NOF_SMART_ANALOG - 1)
            ReDim Pulse(NOF_SMART_PULSE - 1)
            ReDim Temp_A2D(NOF_SMART_TEMP_A2D - 1)
            ReDim Pot(NOF_SMART_POT - 1)
        End Sub
    End Structure

    Protected Const NOF_SMART_RELAYS As Byte = 10
    Protected Const NOF_SMART_ANALOG As Byte = 4
    Protected Const NOF_SMART_PULSE As Byte = 2
    Protected Const NOF_SMART_TEMP_A2D As Byte = 3
    Protected Const NOF_SMART_POT As Byte = 3
    Protected Const NOF_SMART_TEMP As Byte = 3

    Protected m_dgt As datagridTable

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Versions other than 1 return True and leave the grid unformatted.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Column 0 holds the sensor number, column 1 the shown temperature and column 2 the A2D
    ''' reading, and all three columns are read-only.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("SM_Test_Temp0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("SM_Test_Temp1").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("SM_Test_Temp2").ToString

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' Three rows match NOF_SMART_TEMP and NOF_SMART_TEMP_A2D, both 3, which the row loop
        ' indexes directly; a larger row count would overrun those arrays.
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 3

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim bytLoopIndex As Byte

        For bytLoopIndex = 0 To m_intTableTotalRows - 1

            ' Sensor numbers are 1-based, so row 0 shows 1.
            dg_table.AddData(bytLoopIndex + 1, bytLoopIndex, 0)

            ' A stored temperature of exactly 100 is shown as "N/A", with 0 in place of the A2D
            ' value. For example, if temp(1) is 100, row 1 reads 2, "N/A", 0.
            If m_structTest.temp(bytLoopIndex) = 100 Then
                dg_table.AddData("N/A", bytLoopIndex, 1)
                dg_table.AddData(0, bytLoopIndex, 2)

            Else
                ' TempToView formats the value for display; the raw Temp_A2D reading for the same
                ' index goes into column 2.
                dg_table.AddData(TempToView(m_structTest.temp(bytLoopIndex), True), bytLoopIndex, 1)
                dg_table.AddData(m_structTest.Temp_A2D(bytLoopIndex), bytLoopIndex, 2)
            End If
        Next

    End Sub

End Class

''' <summary>
''' Reuses the parent's copied structure but shows only the humidity value and its A2D reading in
''' one row.
''' </summary>
Public Class TestHumidity
    Inherits TestTemperature

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("SM_Test_Hum0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("SM_Test_Hum1").ToString

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2 '2 columns, Humidity, Analog
        m_intTableTotalRows = 1 '1 row

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim bytLoopIndex As Byte

        For bytLoopIndex = 0 To m_intTableTotalRows - 1

            ' A humidity of -1 is shown as "N/A", but column 1 still shows Hum_A2D.
            If m_structTest.Hum = -1 Then
                dg_table.AddData("N/A", bytLoopIndex, 0)
            Else
                dg_table.AddData(m_structTest.Hum, bytLoopIndex, 0)
            End If

            dg_table.AddData(m_structTest.Hum_A2D, bytLoopIndex, 1)

        Next

    End Sub

End Class


''' <summary>
''' Shows one row per relay, labelled with its 1-based number, alongside the relay's state text.
''' </summary>
Public Class TestRelays
    Inherits TestTemperature

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("SM_Test_Relay_Caption0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("SM_Test_Relay_Caption1").ToString

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True


        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()

        ' The row count comes from the relay count for the current m_enumSmartType; any count
        ' other than 4, 6, 8 or 10 leaves m_intTableTotalRows unchanged.
        Select Case m_listIntNOFRelayForType(m_enumSmartType)
            Case 4
                m_intTableTotalRows = 4
            Case 6
                m_intTableTotalRows = 6
            Case 8
                m_intTableTotalRows = 8
            Case 10
                m_intTableTotalRows = 10
        End Select

        m_intTableTotalColumns = 2 '2 columns, num, status ON OFF

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim bytLoopIndex As Byte


        ' All three branches fill the rows the same way, and a relay count outside these cases
        ' adds no data. The Relays array has 10 entries, so each listed count stays in range.
        Select Case m_listIntNOFRelayForType(m_enumSmartType)
            Case 4, 6
                For bytLoopIndex = 0 To m_intTableTotalRows - 1
                    dg_table.AddData(Language("SM_Relay") & " " & bytLoopIndex + 1, bytLoopIndex, 0)
                    ' The state text comes from a language key built from the relay value, so a
                    ' value of 1 looks up "SM_OFF_ON1".
                    dg_table.AddData(Language("SM_OFF_ON" & Trim(m_structTest.Relays(bytLoopIndex))), bytLoopIndex, 1)
                Next
            Case 8
                For bytLoopIndex = 0 To m_intTableTotalRows - 1
                    dg_table.AddData(Language("SM_Relay") & " " & bytLoopIndex + 1, bytLoopIndex, 0)
                    dg_table.AddData(Language("SM_OFF_ON" & Trim(m_structTest.Relays(bytLoopIndex))), bytLoopIndex, 1)
                Next
            Case 10
                For bytLoopIndex = 0 To m_intTableTotalRows - 1
                    dg_table.AddData(Language("SM_Relay") & " " & bytLoopIndex + 1, bytLoopIndex, 0)
                    dg_table.AddData(Language("SM_OFF_ON" & Trim(m_structTest.Relays(bytLoopIndex))), bytLoopIndex, 1)
                Next
        End Select


    End Sub

End Class

''' <summary>
''' Shows the three Pot values against fixed labels.
''' </summary>
Public Class TestInputOutput
    Inherits TestTemperature

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("SM_Test_In_Out_Caption0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("SM_Test_In_Out_Caption1").ToString

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' These three label cells are written once while the grid is prepared, and the data step
        ' fills only column 1.
        dg_display(0, 0) = Language("SM_Input_Output3")
        dg_display(1, 0) = Language("SM_Input_Output4")
        dg_display(2, 0) = Language("SM_Input_Output5")
        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        ' Pot has NOF_SMART_POT entries, which is 3, one for each of the three rows.
        dg_table.AddData(m_structTest.Pot(0), 0, 1)
        dg_table.AddData(m_structTest.Pot(1), 1, 1)
        dg_table.AddData(m_structTest.Pot(2), 2, 1)

    End Sub
End Class

''' <summary>
''' Copies a seven-byte version block and shows it as one label plus a formatted version string,
''' with no Table_Version check.
''' </summary>
Public Class TestDisplayVersion
    Inherits cSmartTable

    ''' <summary>
    ''' Bounds 0 to 6 give seven bytes, and CopyData walks all of them.
    ''' </summary>
    Private cVersion(6) As Byte

    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 1
        ' No column headers are shown, because the single row carries its own label in column 0.
        _ShowColumnsHeader = False

    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim intLoopIndex As Integer
        Dim intIndex As Integer
        intIndex = 1

        For intLoopIndex = 0 To cVersion.Length - 1
            Utilities.ElementConverter(conv_buf, cVersion(intLoopIndex), data_direction, intIndex, IsBigEndian)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        ' Only column 1, the version text, is centered.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0, -1) = LangCollection("SMART_Version0")
        ' Only bytes 4, 3 and 2 are shown; bytes 3 and 2 are padded to two digits. For example,
        ' bytes 4=2, 3=5, 2=7 give "2.05r07".
        dg_table(0, 1, -1) = cVersion(4) & "." & Format(cVersion(3), "00") & "r" & Format(cVersion(2), "00")
    End Sub
End Class
