Option Strict Off
Option Explicit On
Imports DalnoMex
Imports SolnoLio
Imports System.Collections.Generic

''' <summary>
''' Radiant heater table, sent as command 102. It has no grid of its own: Sys_Temp_Curve edits its
''' fields in rows 9 to 11 and sends it first from its TransmitData.
''' </summary>
Public Class Sys_RadiantHeaters
	Inherits SolnoLio.cTable
	
	''' <summary>
	''' Friend so that Sys_Temp_Curve can read and write these fields directly.
	''' </summary>
	Friend rad As Sys_RadiantHeaters_Struct
#Region "Standard Class Properties, Initializations and Standard Class methods"

    Sub New()
        ' initialize base class variables unique for each class:
        m_intTableCommandID = 102
        ' The same table name is used for every table version.
        m_strTableName = "PB_Menu_S_8_8" ' valid for all versions 
    End Sub

    ''' <summary>
    ''' Only version 2 has a layout; any other version leaves conv_buf unchanged.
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
        ' Revision:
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
        ' Revision:
        '*****************************************************************************
        Dim conv_step As Integer
        ' Positions start at 1: Ignition_Rad_Time at 1, Dummy at 2, Rad_Diff at 3, High_Rad_Diff
        ' at 7.
        conv_step = 1
        Utilities.ElementConverterA(conv_buf, rad.Ignition_Rad_Time, data_direction, conv_step) : conv_step = conv_step + 1
        Utilities.ElementConverterA(conv_buf, rad.Dummy, data_direction, conv_step) : conv_step = conv_step + 1
        Utilities.ElementConverterA(conv_buf, rad.Rad_Diff, data_direction, conv_step) : conv_step = conv_step + 4
        Utilities.ElementConverterA(conv_buf, rad.High_Rad_Diff, data_direction, conv_step)
    End Sub

    ''' <summary>
    ''' Empty body, so this always returns False; the grid is built by Sys_Temp_Curve.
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
    End Function

    ''' <summary>
    ''' Empty because rows and columns are set by Sys_Temp_Curve.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        '******************************************************************************************
        ' purpose: The method is intended to set the number of rows and columns the DataGrid
        '          will require to show up
        ' Date : December 2002
        '******************************************************************************************                        
    End Sub

    ''' <summary>
    ''' Empty because grid text for these fields is written by Sys_Temp_Curve.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        '******************************************************************************************
        ' Purpose:  Set grid text
        ' Date of Development :  November 2002
        '******************************************************************************************           
    End Sub

    ''' <summary>
    ''' Empty because Sys_Temp_Curve writes grid values back into rad.
    ''' </summary>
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
    End Sub

    ''' <summary>
    ''' Empty because range checks for rows 9 to 11 are done in Sys_Temp_Curve.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                                    ByRef dg_table As datagridTable)
        ' The method enables the Controller to validate cell value.         
    End Sub

#End Region

End Class
