' Maps one versioned static-pressure settings record between a transfer buffer and a two-column
' editing grid. InitializeTable picks the record type from Table_Version, and later steps branch
' on the same version and on m_enumVentMode. CopyData moves fields to or from conv_buf in a fixed
' sequence. SetRowsAndColsNum sizes the grid, and ConvertDataFromStructureToDataTable fills it.
' ValueValidation checks each edited cell against help_array, and UpdateStruct writes the grid
' back into the record. InitializeTable must run before any member that reads the record, because
' until then the record is Nothing.
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms
Imports ZalviNo

Public Class Sys_StaticPressure : Inherits cPlatinumTable
	''' <summary>
	''' Typed as Object so one field can hold whichever versioned structure InitializeTable creates.
	''' Every member access on it is resolved at runtime, so a field named on a path must exist on
	''' the structures for the versions that reach that path, or the call throws
	''' MissingMemberException. For example, dummy is read only in the version 2 copy, and
	''' SecondPressureFan only on paths guarded for version 5 and up.
	''' </summary>
	Private m_objStaticPressureData As Object
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 105
        _ShowColumnsHeader = False
    End Sub
    ''' <summary>
    ''' Both properties read straight from the late-bound record, so they fail before
    ''' InitializeTable has created it; the returned Byte and SIDE_VENT are converted from the
    ''' record's field at runtime.
    ''' </summary>
    Public ReadOnly Property TunnelPress As Byte
        Get
            Return m_objStaticPressureData.Tunnel_press
        End Get
    End Property
    Public ReadOnly Property SideVent As SIDE_VENT
        Get
            Return m_objStaticPressureData.SideVent
        End Get
    End Property

    ''' <summary>
    ''' Calls the base first, then chooses the structure: version 2 gets the first layout, 3 and 4
    ''' share one, and 5 or higher share another. Any lower version leaves the record as Nothing.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Table_Version = 2 Then
            m_objStaticPressureData = new Sys_StaticPressure_Struct()
        ElseIf Table_Version = 3 Or Table_Version = 4 then
            m_objStaticPressureData = new Sys_StaticPressure_Struct_Ver3()
		Elseif Table_Version >= 5 Then
			m_objStaticPressureData = New Sys_StaticPressure_Struct_Ver5()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same version bands as InitializeTable, so each copy routine only meets the
    ''' structure created for its band; below version 2 nothing is copied.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 2 Then
            CopyDataVer2(data_direction)
        ElseIf Table_Version = 3 Or Table_Version = 4 Then
            CopyDataVer3(data_direction)
		ElseIf	Table_Version >= 5 Then
			CopyDataVer5(data_direction)
        End If
    End Sub
	Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
		' One call list serves both directions, with data_direction deciding which way each field
		' moves, and every field is passed with width 1. The first eleven calls appear in this
		' same sequence in the version 3 and version 5 routines.
		Dim width As Integer = 1

		ElementConverterA(conv_buf, m_objStaticPressureData.SideVent, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Motor, data_direction, width)	
		ElementConverterA(conv_buf, m_objStaticPressureData.TR_Start_Fan, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.STD_MinTunLevel, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Wind_Gust, data_direction, width)	
		ElementConverterA(conv_buf, m_objStaticPressureData.Tunnel_press, data_direction, width)	
		ElementConverterA(conv_buf, m_objStaticPressureData.TransitionTunnel, data_direction, width)	
		ElementConverterA(conv_buf, m_objStaticPressureData.EmergecyOpen, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Min_Level_Low_Press, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Tunnel_Low_Press, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Press_Produce_Time, data_direction, width)
		' The twelfth slot is a placeholder field here; versions 3 and up put AtticAdvanceOpen in
		' the same position.
		ElementConverterA(conv_buf, m_objStaticPressureData.dummy, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.PressEmergencyDelay, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Pressure_Low_Temp, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Pressure_Hi_Temp, data_direction, width)
	End Sub
    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim width As Integer = 1

        ElementConverterA(conv_buf, m_objStaticPressureData.SideVent, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Motor, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.TR_Start_Fan, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.STD_MinTunLevel, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Wind_Gust, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Tunnel_press, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.TransitionTunnel, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.EmergecyOpen, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Min_Level_Low_Press, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Tunnel_Low_Press, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Press_Produce_Time, data_direction, width)
        ' Takes the twelfth slot that version 2 fills with dummy; the last three fields follow in
        ' the version 2 order, giving fifteen calls in all.
        ElementConverterA(conv_buf, m_objStaticPressureData.AtticAdvanceOpen, data_direction, width)
	    ElementConverterA(conv_buf, m_objStaticPressureData.PressEmergencyDelay, data_direction, width)
	    ElementConverterA(conv_buf, m_objStaticPressureData.Pressure_Low_Temp, data_direction, width)
        ElementConverterA(conv_buf, m_objStaticPressureData.Pressure_Hi_Temp, data_direction, width)
    End Sub
	
	''' <summary>
	''' Copy Version 5 Data.
	''' </summary>
	Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        ' Keeps the first twelve fields of version 3 and inserts two more before the final three,
        ' for seventeen calls.
        Dim width As Integer = 1
		
		ElementConverterA(conv_buf, m_objStaticPressureData.SideVent, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Motor, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.TR_Start_Fan, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.STD_MinTunLevel, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Wind_Gust, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Tunnel_press, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.TransitionTunnel, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.EmergecyOpen, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Min_Level_Low_Press, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Tunnel_Low_Press, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Press_Produce_Time, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.AtticAdvanceOpen, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.SecondPressureFan, data_direction, width)
		' temp is a fresh local Byte, so it starts at 0, and anything written into it is discarded
		' when the method returns. This keeps the slot between SecondPressureFan and
		' PressEmergencyDelay without storing it in the record.
		Dim temp As Byte
		ElementConverterA(conv_buf, temp, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.PressEmergencyDelay, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Pressure_Low_Temp, data_direction, width)
		ElementConverterA(conv_buf, m_objStaticPressureData.Pressure_Hi_Temp, data_direction, width)
	End Sub

	''' <summary>
	''' Prepare the grid presentation controls (like combo-boxes etc)
	''' </summary>
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		' Any exception while configuring the grid is swallowed and reported only as a False
		' return; cells configured before the failure stay configured.
		Try
			dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
			' Column 0 carries the row captions written by the fill routines, so it is locked;
			' column 1 holds the editable values.
			dg_display.TheDataGrid.Columns(0).ReadOnly = True
			
			' Rows 1–3 are combos in both modes: rows 1 and 2 show Tunnel_press and
			' TransitionTunnel as yes/no, and row 3 shows SideVent.
			dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell()
			dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell()
			dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell()
			
			' Options are given with keys ending in 0 and then 1. This matches the fill code,
			' which builds the shown text by appending the stored value to the same key prefix, so
			' a Tunnel_press of 1 shows PP_Yes_No1.
			dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
			dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")
			
			dg_display.ComboCellList(2, 1) = Language("PP_Yes_No0")
			dg_display.ComboCellList(2, 1) = Language("PP_Yes_No1")
			
			dg_display.ComboCellList(3, 1) = Language("PP_Min_Vent_Press_Combo0")
			dg_display.ComboCellList(3, 1) = Language("PP_Min_Vent_Press_Combo1")
			
			' In Minimum mode, rows 4 and 5 are the low and high temperature (or difference)
			' values, shown with one decimal. Standard mode instead makes row 8, the Motor
			' setting, a slow/fast combo.
			If m_enumVentMode = VentMode.Minimum then
				dg_display.CellFormat(4,1) = "{0:0.0}"
				dg_display.CellFormat(5,1) = "{0:0.0}"		
			Else
				dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell()
				dg_display.ComboCellList(8, 1) = Language("PP_Slow_Fast0")
				dg_display.ComboCellList(8, 1) = Language("PP_Slow_Fast1")
				
				' This branch builds the row 10 combo for version 5 with 31 options. They follow
				' the order Get2ndPressureString maps values: None for 0, tunnel fans 1–20, then
				' exhaust fans numbered 1–10 for values 21–30.
				If Table_version = 5 Then
					dg_display.CellPresentation(10, 1) = New DataGridViewComboBoxCell()
					dg_display.ComboCellList(10, 1) = Language("Relay_layout_None")
					For i As Integer = 1 To 20
						dg_display.ComboCellList(10, 1) = Language("Relay_layout_TunnelFan") & i.ToString()
					Next
					For i As Integer = 1 To 10
						dg_display.ComboCellList(10, 1) = Language("Relay_layout_ExhFan") & i.ToString()
					Next
				End If	
			End If	
			
			Return True
		Catch ex As Exception
			Return False
		End Try		
	End Function

    ''' <summary>
    ''' Starts at 10 rows. Version 2 in Minimum mode gives 11 rows (0–10), and versions 3 and 4 in
    ''' Minimum mode give 12, adding AtticAdvanceOpen at row 11. Version 5 and up give 12 in Minimum
    ''' mode and 11 in Standard mode, where row 10 is the second pressure fan. Versions 2–4 in
    ''' Standard mode stay at 10. Each count must cover the highest row the fill and update routines
    ''' write for that case.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10

        If Table_Version = 2 And m_enumVentMode = VentMode.Minimum Then
            m_intTableTotalRows += 1
        ElseIf (Table_Version = 3 OR Table_Version = 4) And m_enumVentMode = VentMode.Minimum Then
            m_intTableTotalRows += 2
		ElseIf Table_Version >= 5 Then
			If m_enumVentMode = VentMode.Minimum Then
				m_intTableTotalRows += 2
			Else
				m_intTableTotalRows += 1
			End If
        End If
    End Sub

    ''' <summary>
    ''' In Minimum mode, version 2 and versions 3 and up use separate fill routines. Standard mode
    ''' shares one layout across versions and adds row 10 from version 5.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If m_enumVentMode = VentMode.Minimum Then
            If Table_Version = 2 Then
                UpdateDataGridPVer2(dg_table)
            ElseIf Table_Version >= 3 Then
                UpdateDataGridPVer3(dg_table)
            End If
        Else  ' VentMode.Standard
            For row As Integer = 0 To m_intTableTotalRows - 1
                ' Captions come from consecutive keys offset by 4, so row 0 uses PP_S_Set_Points4
                ' and row 9 uses PP_S_Set_Points13. On version 5, row 10 first gets
                ' PP_S_Set_Points14 and is then relabelled below.
                dg_table(row, 0) = Language("PP_S_Set_Points" & (row + 4))
            Next

            dg_table(0, 1) = m_objStaticPressureData.Wind_Gust
            ' Combo rows hold the translated caption rather than the number; for example, a
            ' TransitionTunnel of 0 becomes the text for PP_Yes_No0. UpdateStruct therefore reads
            ' these rows back through dg_display, not dg_table.
            dg_table(1, 1) = Language("PP_Yes_No" & m_objStaticPressureData.Tunnel_press)
            dg_table(2, 1) = Language("PP_Yes_No" & m_objStaticPressureData.TransitionTunnel)
            dg_table(3, 1) = Language("PP_Min_Vent_Press_Combo" & m_objStaticPressureData.SideVent)        ' Temp range
            dg_table(4, 1) = m_objStaticPressureData.PressEmergencyDelay
            dg_table(5, 1) = m_objStaticPressureData.EmergecyOpen
            dg_table(6, 1) = m_objStaticPressureData.STD_MinTunLevel
            dg_table(7, 1) = m_objStaticPressureData.TR_Start_Fan
            dg_table(8, 1) = Language("PP_Slow_Fast" & m_objStaticPressureData.Motor)      ' Slow Fast
            dg_table(9, 1) = m_objStaticPressureData.Press_Produce_Time

			If Table_Version >= 5 then
				dg_table(10, 1) = Get2ndPressureString()
				dg_table(10, 0) = Language("Sys_StaticPressure_Struct.SecondPressureFan")
			End if
		End If
        ' Runs once every cell is written, in both modes. ValueValidation later restores rejected
        ' cells from help_array and stores accepted values into it.
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Fills eleven rows captioned PP_Set_Points20 to PP_Set_Points30. Rows 4 and 5 pass the stored
    ''' temperatures through TempToView, and UpdateStructPVer2 turns them back with TempToTransmit.
    ''' </summary>
    Private Sub UpdateDataGridPVer2(ByRef dg_table As datagridTable)
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table(row, 0) = Language("PP_Set_Points" & (row + 20))
        Next

        dg_table(0, 1) = m_objStaticPressureData.Wind_Gust
        dg_table(1, 1) = Language("PP_Yes_No" & m_objStaticPressureData.Tunnel_press)
        dg_table(2, 1) = Language("PP_Yes_No" & m_objStaticPressureData.TransitionTunnel)
        dg_table(3, 1) = Language("PP_Min_Vent_Press_Combo" & m_objStaticPressureData.SideVent)        ' Temp range
        dg_table(4, 1) = TempToView(m_objStaticPressureData.Pressure_Low_Temp)
        dg_table(5, 1) = TempToView(m_objStaticPressureData.Pressure_Hi_Temp)
        dg_table(6, 1) = m_objStaticPressureData.PressEmergencyDelay
        dg_table(7, 1) = m_objStaticPressureData.EmergecyOpen
        dg_table(8, 1) = m_objStaticPressureData.Min_Level_Low_Press
        dg_table(9, 1) = m_objStaticPressureData.Tunnel_Low_Press
        dg_table(10, 1) = m_objStaticPressureData.Press_Produce_Time

        UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Serves every version from 3 up in Minimum mode and fills twelve rows, captioned
    ''' PP_Set_Points20 to PP_Set_Points31, with AtticAdvanceOpen in row 11.
    ''' </summary>
    Private Sub UpdateDataGridPVer3(ByRef dg_table As datagridTable)
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table(row, 0) = Language("PP_Set_Points" & (row + 20))
        Next

        ' Only version 4 relabels rows 4 and 5 as incoming-air settings, while versions 4 and
        ' above all convert those rows with DiffToView below.
        If Table_Version = 4 then
            dg_table(4, 0) = Language("Static_pressure_Set_Low_Incoming_Air")
            dg_table(5, 0) = Language("Static_pressure_Set_High_Incoming_Air")
        end if
		
        dg_table(0, 1) = m_objStaticPressureData.Wind_Gust
        dg_table(1, 1) = Language("PP_Yes_No" & m_objStaticPressureData.Tunnel_press)
        dg_table(2, 1) = Language("PP_Yes_No" & m_objStaticPressureData.TransitionTunnel)
        dg_table(3, 1) = Language("PP_Min_Vent_Press_Combo" & m_objStaticPressureData.SideVent)        ' Temp range
        If Table_Version >= 4 then
            dg_table(4, 1) = DiffToView(m_objStaticPressureData.Pressure_Low_Temp) 
            dg_table(5, 1) = DiffToView(m_objStaticPressureData.Pressure_Hi_Temp)   
        Else
            dg_table(4, 1) = TempToView(m_objStaticPressureData.Pressure_Low_Temp)  
            dg_table(5, 1) = TempToView(m_objStaticPressureData.Pressure_Hi_Temp)
        End If

        dg_table(6, 1) = m_objStaticPressureData.PressEmergencyDelay
        dg_table(7, 1) = m_objStaticPressureData.EmergecyOpen
        dg_table(8, 1) = m_objStaticPressureData.Min_Level_Low_Press
        dg_table(9, 1) = m_objStaticPressureData.Tunnel_Low_Press
        dg_table(10, 1) = m_objStaticPressureData.Press_Produce_Time
        dg_table(11, 1) = m_objStaticPressureData.AtticAdvanceOpen

        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Mirrors ConvertDataFromStructureToDataTable row for row. Numeric rows come from dg_table,
    ''' while combo rows come from dg_display, because dg_table holds the translated caption for
    ''' them.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_enumVentMode = VentMode.Minimum Then
            If Table_Version = 2 Then
                UpdateStructPVer2(dg_table, dg_display)
            ElseIf Table_Version >= 3 Then
                UpdateStructPVer3(dg_table, dg_display)
            End If
        Else
            m_objStaticPressureData.Wind_Gust = dg_table(0, 1)
            m_objStaticPressureData.Tunnel_press = dg_display(1, 1)
            m_objStaticPressureData.TransitionTunnel = dg_display(2, 1)
            m_objStaticPressureData.SideVent = dg_display(3, 1)  ' Temp range

            m_objStaticPressureData.PressEmergencyDelay = dg_table(4, 1)
            m_objStaticPressureData.EmergecyOpen = dg_table(5, 1)
            m_objStaticPressureData.STD_MinTunLevel = dg_table(6, 1)
            m_objStaticPressureData.TR_Start_Fan = dg_table(7, 1)
            m_objStaticPressureData.Motor = dg_display(8, 1)   ' Slow Fast
            m_objStaticPressureData.Press_Produce_Time = dg_table(9, 1)
			' Row 10 exists only in Standard mode from version 5, matching SetRowsAndColsNum.
			If Table_Version >= 5 then
				m_objStaticPressureData.SecondPressureFan = dg_display(10, 1)
			End if
		End If
    End Sub

    ''' <summary>
    ''' Reads back the eleven version 2 rows from the positions UpdateDataGridPVer2 filled, turning
    ''' the shown temperatures back into stored form with TempToTransmit.
    ''' </summary>
    Private Sub UpdateStructPVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        m_objStaticPressureData.Wind_Gust = dg_table(0, 1)
        m_objStaticPressureData.Tunnel_press = dg_display(1, 1)
        m_objStaticPressureData.TransitionTunnel = dg_display(2, 1)
        m_objStaticPressureData.SideVent = dg_display(3, 1)  ' Temp range

        m_objStaticPressureData.Pressure_Low_Temp = TempToTransmit(dg_table(4, 1))
        m_objStaticPressureData.Pressure_Hi_Temp = TempToTransmit(dg_table(5, 1))
        m_objStaticPressureData.PressEmergencyDelay = dg_table(6, 1)
        m_objStaticPressureData.EmergecyOpen = dg_table(7, 1)
        m_objStaticPressureData.Min_Level_Low_Press = dg_table(8, 1)
        m_objStaticPressureData.Tunnel_Low_Press = dg_table(9, 1)
        m_objStaticPressureData.Press_Produce_Time = dg_table(10, 1)
    End Sub


    Private Sub UpdateStructPVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        m_objStaticPressureData.Wind_Gust = dg_table(0, 1)
        m_objStaticPressureData.Tunnel_press = dg_display(1, 1)
        m_objStaticPressureData.TransitionTunnel = dg_display(2, 1)
        m_objStaticPressureData.SideVent = dg_display(3, 1)  ' Temp range

        ' Uses the same version test as UpdateDataGridPVer3, so values shown with DiffToView come
        ' back through DiffToTransmit; changing one test without the other would mix the two
        ' conversions.
        If Table_Version >= 4 then
            m_objStaticPressureData.Pressure_Low_Temp = DiffToTransmit(dg_table(4, 1))
            m_objStaticPressureData.Pressure_Hi_Temp = DiffToTransmit(dg_table(5, 1))
        else
            m_objStaticPressureData.Pressure_Low_Temp = TempToTransmit(dg_table(4, 1))
            m_objStaticPressureData.Pressure_Hi_Temp = TempToTransmit(dg_table(5, 1))
        end if

        m_objStaticPressureData.PressEmergencyDelay = dg_table(6, 1)
        m_objStaticPressureData.EmergecyOpen = dg_table(7, 1)
        m_objStaticPressureData.Min_Level_Low_Press = dg_table(8, 1)
        m_objStaticPressureData.Tunnel_Low_Press = dg_table(9, 1)
        m_objStaticPressureData.Press_Produce_Time = dg_table(10, 1)
        m_objStaticPressureData.AtticAdvanceOpen = dg_table(11, 1)
    End Sub
    ''' <summary>
    ''' Appends the current SideVent value, the same field the SideVent property returns.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_objStaticPressureData.SideVent)
    End Sub
    ''' <summary>
    ''' Versions below 2 skip validation entirely; otherwise Minimum and Standard mode each use
    ''' their own row rules.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version >= 2 then
            If m_enumVentMode = VentMode.Minimum then
                ValueValidationPVer2(row_num, col_num, dg_table)
            Else
                ValueValidationSVer2(row_num, col_num, dg_table)
            End If
        end if
    End Sub
    ''' <summary>
    ''' help_array holds the last accepted value of each cell: a rejected edit is overwritten with
    ''' it, and an accepted one is stored into it.
    ''' </summary>
    Private Sub ValueValidationSVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num)

        Select Case row_num
            ' These rows are combo cells, so their text is never range-checked.
            Case 1 To 3, 8, 10 : Return
        End Select

        ' An emptied cell reverts to the last accepted value without a message.
        If new_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' Input that CheckMinus rejects, or that is not numeric, also reverts silently.
        If Not CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Select Case row_num
            Case 0
                max_val = 60
                min_val = 0
            ' Row 4 is PressEmergencyDelay and row 5 is EmergecyOpen, per the Standard fill.
            Case 4
                max_val = 600
                min_val = 10
            Case 5
                max_val = 100
                min_val = 0
            ' Row 6 is STD_MinTunLevel, which is checked and stored here. Row 7, TR_Start_Fan, is
            ' then pulled down to it if higher: with row 7 at 55, entering 40 here sets row 7 to
            ' 40 and records 40 in help_array. The early Return skips the shared check below.
            Case 6
                max_val = 100
                min_val = 0
                If Not CheckMinMaxValue(new_val, min_val, max_val) Then
                    ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = new_val
                    If dg_table(row_num + 1, col_num) > dg_table(row_num, col_num) Then
                        dg_table(row_num + 1, col_num) = dg_table(row_num, col_num)
                        help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                    End If
                End If
                Return

            Case 7
                ' The upper limit is the current row 6 value: with row 6 at 30, an entry of 35 is
                ' rejected with the range 0 to 30.
                max_val = dg_table(row_num - 1, col_num)
                min_val = 0
            ' Row 9 is Press_Produce_Time.
            Case 9
                max_val = 20
                min_val = 6

        End Select

        If Not CheckMinMaxValue(new_val, min_val, max_val) Then
            ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        help_array(row_num, col_num) = new_val
    End Sub

    ''' <summary>
    ''' Follows the Minimum row layout; only rows 1–3 are combos here, and no row limits another.
    ''' </summary>
    Private Sub ValueValidationPVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num)

        Select Case row_num
            Case 1 To 3 : Return
        End Select

        If new_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        If Not CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Select Case row_num
            Case 0
                max_val = 60
                min_val = 0
            ' For version 4 and up, the limits are fixed strings for the unit in use: -20.0 to
            ' 50.0 in Celsius, or the equal range -4.0 to 122.0 in Fahrenheit. Earlier versions
            ' convert -20 and 50 through TempToView, the same conversion used to show these cells.
            Case 4, 5
                If Table_Version >= 4 then
                    If temp_unit = TempUnits.Celcius Then
                        min_val = "-20.0"
                        max_val = "50.0"
                    Else
                        min_val = "-4.0"
                        max_val = "122.0"
                    End If
                Else
                    min_val = TempToView(-20)
                    max_val = TempToView(50)        
                End If
            Case 6  ' Delay Emergency Time 10 to 600 
                max_val = 600
                min_val = 10
            Case 7  ' Emergency open 0 to 100
                max_val = 100
                min_val = 0
            Case 8  ' Min level When Pressure Low 0 to 30
                max_val = 30
                min_val = 0
            Case 9  ' Tunnel Pressure Low 0 to 30
                max_val = 30
                min_val = 0
            Case 10  ' Internal Time for Press Produce 6 to 20
                max_val = 20
                min_val = 6
            ' Row 11 exists only for version 3 and up, where it holds AtticAdvanceOpen.
            Case 11  ' Delay Open Pressure 0 to 300
                max_val = 300
                min_val = 0
        End Select

        ' Each row is checked on its own, and an accepted value becomes the new restore point in
        ' help_array.
        If Not CheckMinMaxValue(new_val, min_val, max_val) Then
            ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_val
        End If
    End Sub

    ''' <summary>
    ''' Reverses the row 10 combo order: 0 gives None, 1–20 give the tunnel fan caption plus the
    ''' number, and 21–30 give the exhaust fan caption plus the value minus 20, so 25 shows exhaust
    ''' fan 5. Any other value returns Nothing.
    ''' </summary>
    Private Function Get2ndPressureString() As String
        if m_objStaticPressureData.SecondPressureFan = 0 then
            return Language("Relay_layout_None")
        ElseIf (m_objStaticPressureData.SecondPressureFan >= 1) AndAlso (m_objStaticPressureData.SecondPressureFan <= 20) Then
            return Language("Relay_layout_TunnelFan") & m_objStaticPressureData.SecondPressureFan
        ElseIf (m_objStaticPressureData.SecondPressureFan >= 21) AndAlso (m_objStaticPressureData.SecondPressureFan <= 30) Then
            return Language("Relay_layout_ExhFan") & (m_objStaticPressureData.SecondPressureFan - 20)
        End If
        Return Nothing
    End function
End Class
