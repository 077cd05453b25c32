Option Strict Off
Option Explicit On

Imports DalnoMex
Imports SolnoLio
Imports System.Collections.Generic
''' <summary>
''' Temperature curve table, sent as command 101. When radiant relays exist it also shows and edits
''' the Sys_RadiantHeaters fields in grid rows 9 to 11.
''' </summary>
Public Class Sys_Temp_Curve
	Inherits SolnoLio.cPlatinumTable
	
	' -----------------------------------------------------------------
	' Purpose: Holds Temperture & fans Graph 
	' Input:
	' Output:
	' Called by: DataEntry
	' Calls:
    ' Last Update: 5/1/2009
    ' -----------------------------------------------------------------

    'Local variable:
    Friend SysTempCurve As Sys_TempCurve_Struct
    ''' <summary>
    ''' Only InitializeTable assigns this, when radiant relays exist and a Sys_RadiantHeaters object
    ''' is among the related objects.
    ''' </summary>
    Dim _Sys_RadiantHeaters As Sys_RadiantHeaters

    ''' <summary>
    ''' Starts False. CheckRadiantExist can only turn it on; only the RadiantExist setter can turn
    ''' it off again.
    ''' </summary>
    Private m_boolRadiantExist As Boolean
#Region "Standard Class Properties, Initializations and Standard Class methods"

    Sub New()
        MyBase.New()
        m_intTableCommandID = 101
        _ShowColumnsHeader = False
        m_boolRadiantExist = False
    End Sub
    ReadOnly Property Reminder() As Single
        Get
            Return SysTempCurve.Reminder
        End Get
    End Property
    WriteOnly Property RadiantExist() As Boolean
        Set(ByVal value As Boolean)
            m_boolRadiantExist = value
        End Set
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' --------------------------------------------------------------------------------------------------
        ' The method is used to pass on the initialized values of the table. 
        ' --------------------------------------------------------------------------------------------------                
        ' from the base class first 
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' call overrides by the class and finally:
        Me.CheckRadiantExist()
        ' The radiant rows in UpdateDataGridVer2 and UpdateStructVer2 read _Sys_RadiantHeaters
        ' whenever this flag is True. A Sys_RadiantHeaters object must therefore be among the
        ' related objects here.
        If m_boolRadiantExist = True Then
            Dim c_name As String
            ' The related objects enable this object to get the parameters it needs from
            ' other objects used to signal the existance of Radiant Heaters
            For tbl_related_Obj As Integer = 0 To _RelatedObjects.Count - 1
                c_name = _RelatedObjects(tbl_related_Obj).GetType.Name
                Select Case c_name
                    Case "Sys_RadiantHeaters"
                        _Sys_RadiantHeaters = _RelatedObjects(tbl_related_Obj)
                    Case Else
                End Select
            Next
        Else
            _Sys_RadiantHeaters = Nothing
            ' Without radiant relays no related table is kept.
            _RelatedObjects.Clear()
        End If
    End Sub
    ''' <summary>
    ''' The radiant table is copied to its buffer and sent first. If that send fails, this table is
    ''' not sent and False is returned.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        If _Sys_RadiantHeaters IsNot Nothing Then
            _Sys_RadiantHeaters.CopyData(DataDirection.StructureToDB)
            If _Sys_RadiantHeaters.TransmitData(Primery, offset) = False Then
                Return False
            End If
        End If

        Return MyBase.TransmitData(Primery, offset)

    End Function

    ''' <summary>
    ''' Only version 2 has a layout, so for any other version conv_buf is left unchanged.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        '******************************************************************************
        ' Purpose: This module will convert data from structure to transmition buffer(conv_buf)
        '          when sending a command or otherwize
        ' Input:  Direction
        ' Output  none
        ' Called By : DataEntry
        ' Calls
        ' Date: 2/8/2006
        ' Revision
        '*****************************************************************************
        If MyBase.Table_Version = 2 Then
            Me.CopyDataVer2(data_direction)
        End If


    End Sub


#End Region

#Region "Table Specific Methods:"
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        '******************************************************************************
        ' Purpose: This module will convert data from structure to transmition buffer(conv_buf)
        '          when sending a command or otherwize
        ' Input:  Direction
        ' Output  none
        ' Called By : DataEntry
        ' Calls
        ' Date: 2/8/2006
        ' Revision
        '*****************************************************************************       
        Dim conv_step As Integer
        ' Positions start at 1: four one-byte fields at 1 to 4, then four-byte fields. For
        ' example, Offset sits at 5, Reminder at 9 and Non_Brood_diff at 25.
        conv_step = 1
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Min_Tun_Fan_On, data_direction, conv_step) : conv_step = conv_step + 1
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Min_Heater, data_direction, conv_step) : conv_step = conv_step + 1
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Temp_Comp_Percent, data_direction, conv_step) : conv_step = conv_step + 1
        ' Dummy fills position 4 so the four-byte fields start at 5. Dropping it would shift every
        ' later field.
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Dummy, data_direction, conv_step) : conv_step = conv_step + 1 'ok            
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Offset, data_direction, conv_step) : conv_step = conv_step + 4
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Reminder, data_direction, conv_step) : conv_step = conv_step + 4
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Target_Hyst, data_direction, conv_step) : conv_step = conv_step + 4
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Heater_Hyst, data_direction, conv_step) : conv_step = conv_step + 4
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Fast_Cool_respond, data_direction, conv_step) : conv_step = conv_step + 4
        Utilities.ElementConverterA(conv_buf, SysTempCurve.Non_Brood_diff, data_direction, conv_step)

    End Sub

    ''' <summary>
    ''' Only version 2 is handled; any other version returns False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        '******************************************************************************************
        ' The method contains all the parameters required to view the table as a DataGrid.
        ' This includes all the items expected to show up in the DataGrid including: 
        '   Colomn width
        '   combo boxes covering list
        '   Messages
        '   background color for non editable cells 
        '******************************************************************************************     

        ' Purpose: The Method enables setting different presentation style foreach 
        '          defined cell in the DataGrid Object
        '          also here you can determine the cell format for each cell or column              
        ' Imports: DataGrid as a flexGrid object reference, the Row, Col, under use
        '          DataGrid column header string
        ' returns: presentation cell type
        ' Date:  December 2002
        ' Modification: February 2003, CB type combo
        '******************************************************************************************     
        If MyBase.Table_Version = 2 Then
            PrepareGridForDisplay = DisplayDataGridVer2(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"

        If Me.m_enumVentMode = VentMode.Minimum Then
            ' Row 6 holds Min_Heater as one of three combo texts. The order of these three entries
            ' must match Combo0 to Combo2.
            dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(6, 1) = Language.Item("PP_Min_Vent_Combo0")
            dg_display.ComboCellList(6, 1) = Language.Item("PP_Min_Vent_Combo1")
            dg_display.ComboCellList(6, 1) = Language.Item("PP_Min_Vent_Combo2")

            dg_display.CellFormat(2, 1) = "{0:0.0}"
            dg_display.CellFormat(3, 1) = "{0:0.0}"
            dg_display.CellFormat(5, 1) = "{0:0.0}"
            dg_display.CellFormat(7, 1) = "{0:0.0}"

            If m_boolRadiantExist = True Then
                dg_display.CellFormat(9, 1) = "{0:0.0}"
                dg_display.CellFormat(10, 1) = "{0:0.0}"
                ' Row 8 is the radiant section heading, left blank in UpdateDataGridVer2.
                dg_display.SetRowAsHeader(8, 0)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Summer mode shows only rows 0 and 1. Minimum mode shows 8 rows, or 12 when radiant relays
    ''' exist (rows 8 to 11 for the radiant section).
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        '******************************************************************************************
        ' purpose: The method is intended to set the number of rows and columns the DataGrid
        '          will require to show up
        ' Date : February 2003
        '******************************************************************************************             
        If Me.Table_Version = 2 Then
            m_intTableTotalColumns = 2
            If m_enumVentMode = VentMode.Minimum Then
                If m_boolRadiantExist = True Then ' Radiant Exsist
                    Me.m_intTableTotalRows = 12
                Else
                    Me.m_intTableTotalRows = 8
                End If
            Else
                Me.m_intTableTotalRows = 2
            End If
        End If


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        '******************************************************************************************
        ' Purpose:  Set grid text
        ' Maintained:
        ' Date of Development :  November 2002
        '******************************************************************************************                
        If Me.Table_Version = 2 Then
            Me.UpdateDataGridVer2(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        '******************************************************************************************
        ' Purpose:  Set grid text
        '
        ' Input:
        ' Output:
        ' Called by: Main
        ' Calls:
        ' Date: January 2003
        ' Change by:
        '******************************************************************************************
        Dim row As Integer
        ' Row labels come from PP_Set_Points1 up to PP_Set_PointsN, one key per row, so adding a
        ' row needs a new key.
        For row = 0 To m_intTableTotalRows - 1
            dg_table(row, 0) = Language.Item("PP_Set_Points" & CStr(row + 1))
        Next

        dg_table(0, 1) = Me.DiffToView(SysTempCurve.Offset)
        dg_table(1, 1) = Me.DiffToView(SysTempCurve.Reminder)

        If Me.m_enumVentMode = VentMode.Minimum Then
            dg_table(2, 1) = Me.DiffToView(SysTempCurve.Target_Hyst)
            dg_table(3, 1) = Me.DiffToView(SysTempCurve.Heater_Hyst)
            dg_table(4, 1) = SysTempCurve.Temp_Comp_Percent
            dg_table(5, 1) = Me.DiffToView(SysTempCurve.Fast_Cool_respond)
            ' The stored Min_Heater number selects the PP_Min_Vent_Combo text with the same
            ' suffix.
            dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(SysTempCurve.Min_Heater))
            dg_table(7, 1) = Me.DiffToView(SysTempCurve.Non_Brood_diff)

            If m_boolRadiantExist = True Then ' Radiant Heaters Exist

                dg_table(8, 1) = ""
                ' _Sys_RadiantHeaters must be set here, since the flag is True.
                dg_table(9, 1) = Me.DiffToView(_Sys_RadiantHeaters.rad.Rad_Diff)
                dg_table(10, 1) = Me.DiffToView(_Sys_RadiantHeaters.rad.High_Rad_Diff)
                dg_table(11, 1) = _Sys_RadiantHeaters.rad.Ignition_Rad_Time
            End If
        End If

        ' Records the shown values so that ValueValidation can restore a rejected cell.
        Me.UpdateHelpArray(dg_table)

    End Sub



    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                    Optional ByRef AbortTransmit As Boolean = False)
        'Purpose: Loads the table struct from DB Table or screen depending on the parameters
        'Inputs: DG_table - screen table
        '        direction - Screen to Structure or Structure to Screen?
        '        Db_table - DB Table to be updated
        '        language - language
        'Outputs: in case of structure to screen - the DataGrid screen (Ref parameter)
        '         in case of screen to structure - the DB_Table (Ref parameter)
        'Calls:
        'Called by:
        '******************************************************************************        
        If Me.Table_Version = 2 Then
            Me.UpdateStructVer2(dg_table, dg_display)
        End If
    End Sub
    ''' <summary>
    ''' Reverses UpdateDataGridVer2 row for row, so the two row layouts must stay in step. Row 6 is
    ''' read from dg_display, not from dg_table.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' DiffToTransmit undoes DiffToView before the value goes back into the struct.
        SysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
        SysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))

        If Me.m_enumVentMode = VentMode.Minimum Then
            SysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
            SysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
            SysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
            SysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
            SysTempCurve.Min_Heater = dg_display(6, 1)
            SysTempCurve.Non_Brood_diff = DiffToTransmit(dg_table(7, 1))
            If m_boolRadiantExist = True Then ' Radiant Exists

                _Sys_RadiantHeaters.rad.Rad_Diff = DiffToTransmit(dg_table(9, 1))
                _Sys_RadiantHeaters.rad.High_Rad_Diff = DiffToTransmit(dg_table(10, 1))
                _Sys_RadiantHeaters.rad.Ignition_Rad_Time = dg_table(11, 1)
            End If
        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                                  ByRef dg_table As datagridTable)
        ' The method enables the Controller to validate cell value.         
        ' Purpose: The method enables checking the table values while or before transmitting the values
        '           to Controller. This procedure is used by both the data entry program and the main application
        ' Imports: datagrid as a reference parameter to be able to change the wrong values to old correct ones        
        ' Returns: the wrong value to it's corresponding value in the help array
        ' Date: February 2003
        '******************************************************************************************       
        If Me.Table_Version = 2 Then
            Me.ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub
    ''' <summary>
    ''' A blank cell, or one failing CheckMinus or IsNumeric, is restored from help_array without a
    ''' message. An out-of-range value shows the limits and is restored. An accepted value becomes
    ''' the new restore point.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, _
                                  ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim value As Object
        value = dg_table(row_num, col_num)

        ' Row 6 is the combo row and gets no range check.
        If row_num = 6 Then ' These value can not be changed
            Exit Sub
        End If
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf (Not CheckMinus(value) Or Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Limits are written in stored units and passed through DiffToView so they match the
            ' grid's units. Row 8, or any row not listed, keeps min and max at 0.
            Select Case row_num
                Case 0
                    min = DiffToView(-5.5)
                    max = DiffToView(5.5)
                Case 1
                    min = DiffToView(0)
                    max = DiffToView(55)
                Case 2, 3
                    min = DiffToView(0.2)
                    max = DiffToView(10)
                Case 4
                    ' Temp_Comp_Percent is shown unconverted, so its limits are raw.
                    min = 0
                    max = 30
                Case 5
                    min = DiffToView(0.5)
                    max = DiffToView(10)
                Case 7
                    min = DiffToView(-55.5)
                    max = DiffToView(10)
                Case 9
                    min = DiffToView(-10)
                    max = DiffToView(10)

                Case 10
                    min = DiffToView(0)
                    max = DiffToView(10)

                Case 11
                    ' Ignition_Rad_Time is also unconverted, with a raw limit of 0 to 240.
                    min = 0
                    max = 240

            End Select

            If CheckMinMaxValue(value, min, max) = False Then 'Check the min/max value
                ShowMinMaxMsg(Language.Item("PP_Message5"), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else
                ' Later invalid entries in this cell revert to this value.
                help_array(row_num, col_num) = value
            End If
        End If
    End Sub

#End Region

#Region "Other Class's Properties and Methods:"
    ''' <summary>
    ''' Checks relay positions 1 to 80 (position 0 is not checked). Any relay code from RADIANT1LOW
    ''' to RADIANT8IGNITION counts as a radiant heater.
    ''' </summary>
    Private Sub CheckRadiantExist()
        For I = 1 To 80
            If _RelaysLayout(I) >= modConsts.Relays.RADIANT1LOW And _RelaysLayout(I) <= modConsts.Relays.RADIANT8IGNITION Then
                Me.m_boolRadiantExist = True

                Exit Sub
            End If

        Next
    End Sub
#Region "Synchronization with the main program:"
    '##########################################################################################

    Public Overrides Sub UpdateVariables(ByRef temp_reminder As Single)
        ' ---------------------------------------------------------------------------------------
        ' Purpose: This method updates the values of the conditioned reminder shared temp. 
        '           If the main program can hold the values of the conditioned reminder
        '           (in class like Main_Filter, Side_Vent, Side_Vent_Speed_Based etc.)
        '           then, similarly to task to this method should also be exist in the data entry
        '           version as well
        ' Date: 5/11/06
        ' ----------------------------------------------------------------------------------------
        temp_reminder = Me.SysTempCurve.Reminder
    End Sub

    '##########################################################################################
#End Region

#End Region

End Class
