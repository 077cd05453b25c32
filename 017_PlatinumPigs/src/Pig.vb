' Presents a controller's twelve-byte installation setup record as a ten-row, two-column editable
' grid, and exposes its unit choices as typed values. CopyData moves the bytes between the shared
' conversion buffer and install_setup. ConvertDataFromStructureToDataTable and
' PrepareGridForDisplay turn the stored codes into localized labels and combo choices, and
' UpdateStruct reads the edited cells back into the structure. The unit properties and
' UpdateVariables all read the same install_setup, so they reflect whatever the last CopyData or
' UpdateStruct left there. A second class reuses a base inventory table and swaps in its own
' localized row labels.
Imports SolnoLio.cPlatinumTable
Imports DalnoMex

Public Class SetupPig
    Inherits SolnoLio.cPlatinumTable
    ''' <summary>
    ''' Sets the identity the base table works with: command 49, table name "Setup", no column
    ''' header row, and sending enabled.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 49
        MyBase._ShowColumnsHeader = False
        m_strTableName = "Setup"
        MyBase.enable_send_to = True
    End Sub
    ''' <summary>
    ''' Holds twelve one-byte codes. The field order is the order CopyData walks the buffer, so
    ''' reordering or inserting a field shifts every later byte.
    ''' </summary>
    Public Structure Setup_Struct
        Public Vent_Mode As Byte
        Public Language As Byte
        Public Temp_Unit As Byte
        Public Pressure_Unit As Byte
        Public Growing_Zone As Byte
        Public MinimumVent As Byte
        Public C_Natural As Byte
        Public C_Tunnel As Byte
        Public History_Setup As Byte
        Public Length_Unit As Byte
        Public Capacity_unit As Byte
        Public Weight_Unit As Byte
    End Structure
    ''' <summary>
    ''' Backing record shared by every member here; it stays all zeros until CopyData or
    ''' UpdateStruct fills it.
    ''' </summary>
    Protected install_setup As Setup_Struct


    ''' <summary>
    ''' Code 0 means Celsius; any other value, not only 1, reads as Fahrenheit.
    ''' </summary>
    Public ReadOnly Property TempUnitSetup() As DalnoMex.TempUnits
        Get
            If install_setup.Temp_Unit = 0 Then
                Return TempUnits.Celsius
            Else
                Return TempUnits.Fahrenheit
            End If
        End Get
    End Property

    ''' <summary>
    ''' Code 2 and any code above 5 fall through to the mBar_HPa default. For example, a stored 2
    ''' returns mBar_HPa while a stored 1 returns hPa.
    ''' </summary>
    Public ReadOnly Property PressUnitSetup() As PressureUnits
        Get
            Dim tmp_pressure As PressureUnits = PressureUnits.mBar_HPa
            Select Case install_setup.Pressure_Unit
                Case 0
                    tmp_pressure = PressureUnits.mBar
                Case 1
                    tmp_pressure = PressureUnits.hPa
                Case 3
                    tmp_pressure = PressureUnits.mmHg
                Case 4
                    tmp_pressure = PressureUnits.PSI
                Case 5
                    tmp_pressure = PressureUnits.in_WG
            End Select
            Return tmp_pressure
        End Get
    End Property
    ''' <summary>
    ''' Weight, capacity and length follow the same rule as temperature: 0 picks the first unit and
    ''' anything else picks the second.
    ''' </summary>
    Public ReadOnly Property WeightUnitSetup() As DalnoMex.WeightUnits
        Get
            If install_setup.Weight_Unit = 0 Then
                Return WeightUnits.Kg
            Else
                Return WeightUnits.Lb
            End If
        End Get
    End Property
    Public ReadOnly Property CapacityUnitSetup() As DalnoMex.CapcityUnits
        Get
            If install_setup.Capacity_unit = 0 Then
                Return CapcityUnits.Piglets
            Else
                Return CapcityUnits.Pigs
            End If
        End Get
    End Property
    Public ReadOnly Property LengthUnitSetup() As DalnoMex.LengthUnits
        Get
            If install_setup.Length_Unit = 0 Then
                Return LengthUnits.Meter
            Else
                Return LengthUnits.Feet
            End If
        End Get
    End Property
    ''' <summary>
    ''' These four return raw codes with no mapping. Growing_Zone has no grid row, so it only
    ''' changes through CopyData.
    ''' </summary>
    Public ReadOnly Property GrowingZones() As Byte
        Get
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
    ''' <summary>
    ''' pos starts at 1 and is handed to every call in turn, so the call order fixes each field's
    ''' position in conv_buf. Because the same sequence serves both directions, reads and writes
    ''' stay symmetric.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim pos As Integer = 1
        ElementConverterA(conv_buf, install_setup.Vent_Mode, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Language, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Temp_Unit, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Pressure_Unit, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Growing_Zone, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.MinimumVent, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.C_Natural, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.C_Tunnel, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.History_Setup, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Length_Unit, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Capacity_unit, data_direction, pos)
        ElementConverterA(conv_buf, install_setup.Weight_Unit, data_direction, pos)
    End Sub
    ''' <summary>
    ''' Locks column 0 (the labels) and the vent-mode value in row 0; rows 1 to 9 get combo cells.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellPresentation(1, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(2, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(3, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(4, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(5, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(6, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(7, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(8, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.CellPresentation(9, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True

        ' The loops supply option text in ascending code order, so each option's position lines up
        ' with the byte code it stands for; the two-choice rows take codes 0 and 1.
        For i As Integer = 0 To 1
            dg_display.ComboCellList(1, 1) = Language("PP_Temp_Unit" & i)
            dg_display.ComboCellList(3, 1) = Language("PP_Capacity_Unit" & i)
            dg_display.ComboCellList(4, 1) = Language("PP_Length_Unit" & i)
            dg_display.ComboCellList(5, 1) = Language("PP_Weight_Unit" & i)
            dg_display.ComboCellList(6, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(7, 1) = Language("PP_Yes_No" & i)
            dg_display.ComboCellList(8, 1) = Language("PP_Yes_No" & i)
        Next
        ' Offers pressure keys 0 through 5, including 2, which PressUnitSetup maps to the mBar_HPa
        ' default.
        For p As PressureUnits = 0 To 5
            dg_display.ComboCellList(2, 1) = Language("PP_Pressure_Unit" & p)
        Next
        ' Provides thirteen history choices, codes 0 to 12.
        For i As Integer = 0 To 12
            dg_display.ComboCellList(9, 1) = Language("PP_Install_Setup_His_Res" & i)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Ten rows match the ten rows that ConvertDataFromStructureToDataTable fills.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The labels skip key PP_Instl_Setup7. The first loop writes keys 1 to 6 into rows 0 to 5,
        ' and the second writes keys 8 to 11 into rows 6 to 9 (i=7 puts key 8 in row 6, i=10 puts
        ' key 11 in row 9).
        For i As Integer = 0 To 5
            dg_table.AddData(Language("PP_Instl_Setup" & (i + 1)), i, 0)
        Next
        For i As Integer = 7 To m_intTableTotalRows
            dg_table.AddData(Language("PP_Instl_Setup" & (i + 1)), i - 1, 0)
        Next

        ' This row order (vent mode, then units, then yes/no flags, then history) differs from the
        ' structure order, and UpdateStruct reads back by these same row numbers. Language and
        ' Growing_Zone have no row.
        dg_table.AddData(Language("PP_Vent_Mode" & install_setup.Vent_Mode), 0, 1)
        dg_table.AddData(Language("PP_Temp_Unit" & install_setup.Temp_Unit), 1, 1)
        dg_table.AddData(Language("PP_Pressure_Unit" & install_setup.Pressure_Unit), 2, 1)
        dg_table.AddData(Language("PP_Capacity_Unit" & install_setup.Capacity_unit), 3, 1)
        dg_table.AddData(Language("PP_Length_Unit" & install_setup.Length_Unit), 4, 1)
        dg_table.AddData(Language("PP_Weight_Unit" & install_setup.Weight_Unit), 5, 1)
        dg_table.AddData(Language("PP_Yes_No" & install_setup.MinimumVent), 6, 1)
        dg_table.AddData(Language("PP_Yes_No" & install_setup.C_Natural), 7, 1)
        dg_table.AddData(Language("PP_Yes_No" & install_setup.C_Tunnel), 8, 1)
        dg_table.AddData(Language("PP_Install_Setup_His_Res" & install_setup.History_Setup), 9, 1)
        ' Runs last so the help data is built from the completed table.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Copies back only rows 1 to 9; Vent_Mode (row 0, read-only), Language and Growing_Zone keep
    ''' their current values.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        install_setup.Temp_Unit = dg_display(1, 1)
        install_setup.Pressure_Unit = dg_display(2, 1)
        install_setup.Capacity_unit = dg_display(3, 1)
        install_setup.Length_Unit = dg_display(4, 1)
        install_setup.Weight_Unit = dg_display(5, 1)
        install_setup.MinimumVent = dg_display(6, 1)
        install_setup.C_Natural = dg_display(7, 1)
        install_setup.C_Tunnel = dg_display(8, 1)
        ' An empty history cell becomes code 0 instead of being converted to Byte.
        If dg_display(9, 1) Is DBNull.Value Then
            install_setup.History_Setup = 0
        Else
            install_setup.History_Setup = dg_display(9, 1)
        End If
    End Sub
    ''' <summary>
    ''' Returns three codes as strings in this fixed order: vent mode, natural, tunnel.
    ''' </summary>
    Public Function ToArray() As String()
        Return {install_setup.Vent_Mode, install_setup.C_Natural, install_setup.C_Tunnel}
    End Function
    ''' <summary>
    ''' Appends nine codes in an order unlike the structure's: weight comes before pressure, and
    ''' Vent_Mode, Language and History_Setup are absent. Code that reads the list depends on these
    ''' positions.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As System.Collections.Generic.List(Of Object))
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

''' <summary>
''' Reuses the base inventory table unchanged except for its first-column labels.
''' </summary>
Public Class BirdInventory
    Inherits Controller_403_Tables.BirdInventory
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        MyBase.ConvertDataFromStructureToDataTable(dg_table)
        ' Overwrites the base labels in rows 0 to 8 of column 0 with keys PP_ANIMAL_INVENTORY0 to
        ' PP_ANIMAL_INVENTORY8. The cast to SolnoLio.cTable is how LangCollection is reached.
        For i As Int16 = 0 To 8
            dg_table(i, 0) = DirectCast(Me, SolnoLio.cTable).LangCollection("PP_ANIMAL_INVENTORY" & i.ToString)
        Next
    End Sub
End Class
