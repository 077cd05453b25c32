' Holds the controller's setup table (command 49) as twelve bytes and moves them between the
' controller buffer, a two-column grid and the rest of the program. CopyData fills or empties the
' structure through conv_buf. ConvertDataFromStructureToDataTable turns the bytes into localized
' text for display, and UpdateStruct reads the edited grid back into the bytes. The inherited
' VentMode picks one of two layouts: when it is 1 the capacity row is dropped and every later row
' moves up by one. PrepareGridForDisplay, ConvertDataFromStructureToDataTable, UpdateStruct and
' ValueValidation must therefore all use the same row numbering.
Imports System.Drawing
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex


' ****************************************
'
'           Setup Table - command 49
'
'
'
' ****************************************

Public Class Setup
    Inherits cPlatinumTable

    ''' <summary>
    ''' The field order is the order in which CopyData walks the buffer, so adding or moving a field
    ''' here needs the matching change there.
    ''' </summary>
    Structure Setup_Struct
        Dim Vent_Mode As Byte
        Dim Language As Byte
        Dim Temp_Unit As Byte
        Dim Pressure_Unit As Byte
        Dim Growing_Zone As Byte
        Dim MinimumVent As Byte
        Dim C_Natural As Byte
        Dim C_Tunnel As Byte
        Dim History_Setup As Byte
        Dim Length_Unit As Byte
        Dim Capacity_unit As Byte
        Dim Weight_Unit As Byte
    End Structure

    ''' <summary>
    ''' Shared by the whole class: CopyData and UpdateStruct write it, while the properties, grid
    ''' conversion, ToArray and UpdateVariables read it.
    ''' </summary>
    Protected install_setup As Setup_Struct

#Region "Properties"

    Public ReadOnly Property TempUnitSetup() As TempUnits

        Get
            ' Only 0 means Celsius; every other byte, not just 1, reads as Fahrenheit.
            If install_setup.Temp_Unit = 0 Then Return TempUnits.Celsius

            Return TempUnits.Fahrenheit
        End Get
    End Property


    Public ReadOnly Property PressUnitSetup() As PressureUnits

        Get
            Dim rv As PressureUnits

            ' Bytes 0 to 5 map to the six units in the same order as the pressure combo list; any
            ' other byte matches no case and returns the enum's zero value.
            Select Case install_setup.Pressure_Unit
                Case 0
                    rv = PressureUnits.PSI
                Case 1
                    rv = PressureUnits.Cmh2o
                Case 2
                    rv = PressureUnits.mbar
                Case 3
                    rv = PressureUnits.Cmh2o_High
                Case 4
                    rv = PressureUnits.Velvono_400
                Case 5
                    rv = PressureUnits.IDEX_400
            End Select

            Return rv
        End Get
    End Property

    Public ReadOnly Property WeightUnitSetup() As WeightUnits

        Get
            ' Only 0 gives kilograms; any other byte gives pounds.
            If install_setup.Weight_Unit = 0 Then
                Return WeightUnits.KG
            Else
                Return WeightUnits.LB
            End If
        End Get
    End Property

    Public ReadOnly Property CapacityUnitSetup() As CapcityUnits
        Get
            ' Only 0 gives liters; any other byte gives Cf.
            If install_setup.Capacity_unit = 0 Then Return CapcityUnits.Liter
            Return CapcityUnits.Cf
        End Get
    End Property

    Public ReadOnly Property LengthUnitSetup() As LengthUnits

        Get
            ' Only 0 gives centimeters; any other byte gives inches.
            If install_setup.Length_Unit = 0 Then
                Return LengthUnits.CM
            Else
                Return LengthUnits.Inch
            End If
        End Get
    End Property

    Public ReadOnly Property GrowingZones() As Byte
        Get
            ' The raw byte is returned; edits made in the grid are held to 1 to 4 by
            ' ValueValidation.
            Return install_setup.Growing_Zone
        End Get
    End Property

    Public ReadOnly Property Tunnel() As Byte
        Get
            Return install_setup.C_Tunnel
        End Get
    End Property

    Public ReadOnly Property NaturalVent() As Byte
        Get
            Return install_setup.C_Natural
        End Get
    End Property

    Public ReadOnly Property MinimumVent() As Byte
        Get
            Return install_setup.MinimumVent
        End Get
    End Property


#End Region

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' ptr starts at 1 and the same variable goes to every call, so each field's buffer
        ' position follows the call order. This order matches Setup_Struct and includes Language
        ' and History_Setup, even though Language is never shown in the grid.
        Dim ptr As Integer = 1

        Utilities.ElementConverterA(conv_buf, install_setup.Vent_Mode, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Language, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Temp_Unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Pressure_Unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Growing_Zone, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.MinimumVent, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.C_Natural, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.C_Tunnel, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.History_Setup, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Length_Unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Capacity_unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, install_setup.Weight_Unit, data_direction, ptr)
    End Sub

    Public Sub New()

        m_intTableCommandID = 49
        _ShowColumnsHeader = False
        m_strTableName = "Setup"
        enable_send_to = True

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim x As Integer


        ' Column 0 holds the labels, and row 0's value (vent mode) is made read-only and gray
        ' below, so VentMode cannot be changed from this grid.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell

        ' The growing-zones row stays a plain text cell: it is row 6 in the full layout and row 5
        ' when VentMode is 1. The other index is a combo, holding weight at 5 or minimum vent at
        ' 6.
        If VentMode = 0 Then
            dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
        Else
            dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
        End If

        dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(9, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(10, 1) = New DataGridViewComboBoxCell

        dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray
        ' ---------------------------------------------------
        For x = 0 To 1

            ' Each pass adds entry x, so every two-entry list gets index 0 and then 1, and the
            ' selected index equals the byte UpdateStruct stores. This branch is shifted up by one
            ' (length at 3, weight at 4, yes/no at 6 to 8), while the other branch puts capacity
            ' at 3.
            If VentMode = 1 Then

                dg_display.ComboCellList(1, 1) = Language.Item("PP_Temp_Unit" & CStr(x))
                dg_display.ComboCellList(3, 1) = Language.Item("PP_Length_Unit" & CStr(x))
                dg_display.ComboCellList(4, 1) = Language.Item("PP_Weight_Unit" & CStr(x))
                dg_display.ComboCellList(6, 1) = Language.Item("PP_Yes_No" & CStr(x))
                dg_display.ComboCellList(7, 1) = Language.Item("PP_Yes_No" & CStr(x))
                dg_display.ComboCellList(8, 1) = Language.Item("PP_Yes_No" & CStr(x))

            Else

                dg_display.ComboCellList(1, 1) = Language.Item("PP_Temp_Unit" & CStr(x))
                dg_display.ComboCellList(3, 1) = Language.Item("PP_Capacity_Unit" & CStr(x))
                dg_display.ComboCellList(4, 1) = Language.Item("PP_Length_Unit" & CStr(x))
                dg_display.ComboCellList(5, 1) = Language.Item("PP_Weight_Unit" & CStr(x))

                dg_display.ComboCellList(7, 1) = Language.Item("PP_Yes_No" & CStr(x))
                dg_display.ComboCellList(8, 1) = Language.Item("PP_Yes_No" & CStr(x))
                dg_display.ComboCellList(9, 1) = Language.Item("PP_Yes_No" & CStr(x))

            End If

        Next

        ' ---------------------------------------------------
        Dim row_num As Integer
        Dim s As PressureUnits

        ' The controller's units in its own numbering, 0 (PSI) to 5 (IDEX_400) as PressUnitSetup
        ' reads them (DalnoMex numbers PSI and IDEX_400 otherwise): the entry's index is the byte sent.
        For s = 0 To 5
            dg_display.ComboCellList(2, 1) = Language.Item("PP_Pressure_Unit" & CStr(CByte(s)))
        Next

        ' The history list sits on the last row, 9 or 10, and its thirteen entries cover
        ' History_Setup bytes 0 to 12.
        row_num = IIf(VentMode = 1, 9, 10)

        For x = 0 To 12
            dg_display.ComboCellList(row_num, 1) = Language.Item("PP_Install_Setup_His_Res" & CStr(x))
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Eleven rows is the full layout; ConvertDataFromStructureToDataTable lowers the count to
        ' 10 when VentMode is 1.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 11
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim x As Integer

        ' first column - the data descriptions
        For x = 0 To m_intTableTotalRows - 1
            ' Gives labels PP_Instl_Setup1 to PP_Instl_Setup11 for rows 0 to 10, as long as
            ' m_intTableTotalRows is 11 at this point, as SetRowsAndColsNum sets it.
            dg_table.AddData(Language.Item("PP_Instl_Setup" & CStr(x + 1)), x, 0)
        Next

        ' Each value cell shows the localized text whose key ends in the stored byte; for example,
        ' Pressure_Unit 2 gives the key "PP_Pressure_Unit2". Growing zones is the only value shown
        ' as a plain number.
        dg_table.AddData(Language.Item("PP_Vent_Mode" & CStr(install_setup.Vent_Mode)), 0, 1)
        dg_table.AddData(Language.Item("PP_Temp_Unit" & CStr(install_setup.Temp_Unit)), 1, 1)
        dg_table.AddData(Language.Item("PP_Pressure_Unit" & CStr(install_setup.Pressure_Unit)), 2, 1)
        dg_table.AddData(Language.Item("PP_Capacity_Unit" & CStr(install_setup.Capacity_unit)), 3, 1)
        dg_table.AddData(Language.Item("PP_Length_Unit" & CStr(install_setup.Length_Unit)), 4, 1)
        dg_table.AddData(Language.Item("PP_Weight_Unit" & CStr(install_setup.Weight_Unit)), 5, 1)
        dg_table.AddData(install_setup.Growing_Zone, 6, 1)
        dg_table.AddData(Language.Item("PP_Yes_No" & CStr(install_setup.MinimumVent)), 7, 1)
        dg_table.AddData(Language.Item("PP_Yes_No" & CStr(install_setup.C_Natural)), 8, 1)
        dg_table.AddData(Language.Item("PP_Yes_No" & CStr(install_setup.C_Tunnel)), 9, 1)
        dg_table.AddData(Language.Item("PP_Install_Setup_His_Res" & CStr(install_setup.History_Setup)), 10, 1)

        ' Removing the capacity row after all rows are filled moves rows 4 to 10 up to 3 to 9,
        ' giving the layout that PrepareGridForDisplay and UpdateStruct expect for VentMode 1.
        If VentMode = 1 Then
            dg_table.RemoveRow(3)
            m_intTableTotalRows = 10
        End If

        ' Called after the row removal, so it sees the final row numbering that ValueValidation
        ' indexes into.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Vent_Mode and Language are never read back. In VentMode 1, Capacity_unit keeps its previous
    ''' value because its row is not shown. Each cell is converted implicitly to Byte, so a
    ''' non-numeric, negative or above-255 value raises an exception here.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        install_setup.Temp_Unit = dg_display.Item(1, 1)

        If VentMode = 1 Then

            install_setup.Temp_Unit = dg_display.Item(1, 1)
            install_setup.Pressure_Unit = dg_display.Item(2, 1)
            install_setup.Length_Unit = dg_display.Item(3, 1)
            install_setup.Weight_Unit = dg_display.Item(4, 1)
            install_setup.Growing_Zone = dg_display.Item(5, 1)
            install_setup.MinimumVent = dg_display.Item(6, 1)
            install_setup.C_Natural = dg_display.Item(7, 1)
            install_setup.C_Tunnel = dg_display.Item(8, 1)

            ' An empty history cell is stored as 0 instead of going through the Byte conversion.
            If dg_display.Item(9, 1) Is System.DBNull.Value Then
                install_setup.History_Setup = 0
            Else
                install_setup.History_Setup = dg_display.Item(9, 1)
            End If

        Else

            install_setup.Temp_Unit = dg_display.Item(1, 1)
            install_setup.Pressure_Unit = dg_display.Item(2, 1)
            install_setup.Capacity_unit = dg_display.Item(3, 1)
            install_setup.Length_Unit = dg_display.Item(4, 1)
            install_setup.Weight_Unit = dg_display.Item(5, 1)
            install_setup.Growing_Zone = dg_display.Item(6, 1)
            install_setup.MinimumVent = dg_display.Item(7, 1)
            install_setup.C_Natural = dg_display.Item(8, 1)
            install_setup.C_Tunnel = dg_display.Item(9, 1)

            If dg_display.Item(10, 1) Is System.DBNull.Value Then
                install_setup.History_Setup = 0
            Else
                install_setup.History_Setup = dg_display.Item(10, 1)
            End If
        End If


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim check_val As Object = dg_table.Item(row_num, col_num)

        Dim validation_row As Integer
        ' The growing-zones row is 5 when the capacity row is removed and 6 otherwise; every other
        ' row returns at once without a check.
        If VentMode = 1 Then
            validation_row = 5
        Else
            validation_row = 6
        End If

        Select Case row_num

            Case validation_row

                ' growing zones
                If Utilities.CheckMinus(check_val) = False Or Not IsNumeric(check_val) Then
                    ' A value that fails Utilities.CheckMinus or is not numeric is silently
                    ' replaced by the last accepted one, with no message.
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                min_val = 1
                max_val = 4

            Case Else
                Exit Sub

        End Select

        ' now do min max check
        If Utilities.CheckMinMaxValue(check_val, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_val, max_val)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' in case all ok update help array
        help_array(row_num, col_num) = check_val

    End Sub

    Public Function ToArray() As String()

        ' An upper bound of 3 gives four elements. Each byte is converted to decimal text, so a
        ' Growing_Zone of 3 becomes "3".
        Dim result As String() = New String(3) {}

        result(0) = install_setup.Vent_Mode
        result(1) = install_setup.Growing_Zone
        result(2) = install_setup.C_Natural
        result(3) = install_setup.C_Tunnel

        Return result

    End Function

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

        ' Nine values are appended in a fixed order that differs from the structure order:
        ' temperature, weight, pressure, capacity, length, growing zones, minimum vent, natural,
        ' tunnel. Vent_Mode, Language and History_Setup are left out, so anything reading this
        ' list by position depends on this order.
        VariablesList.Add(install_setup.Temp_Unit)
        VariablesList.Add(install_setup.Weight_Unit)
        VariablesList.Add(install_setup.Pressure_Unit)
        VariablesList.Add(install_setup.Capacity_unit)
        VariablesList.Add(install_setup.Length_Unit)
        VariablesList.Add(install_setup.Growing_Zone)
        VariablesList.Add(install_setup.MinimumVent)
        VariablesList.Add(install_setup.C_Natural)
        VariablesList.Add(install_setup.C_Tunnel)

    End Sub
End Class
