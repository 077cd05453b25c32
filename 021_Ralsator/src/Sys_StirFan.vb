Option Strict Off
Option Explicit On
Imports DalnoMex

''' <summary>
''' Stir fan table, sent as command 104. Only CopyData does work here; every grid method is empty.
''' </summary>
Public Class Sys_StirFan
	Inherits SolnoLio.cTable
	
	' -----------------------------------------------------------------
	' Purpose: Holds Stir Fan Parameters
	' Input:
	' Output:
	' Called by: DataEntry
	' Calls:
	' Last Update: 3/19/2003
	' -----------------------------------------------------------------
	
	Friend stir_fan As Sys_StirFan_Struct
    Sub New()
        'Note: Some of the table Class Parameters are assigned in the base class while implementing the table version
        Me.m_intTableCommandID = 104
        ' The table name is left empty here.
        Me.m_strTableName = ""
    End Sub
    ''' <summary>
    ''' Only version 2 has a layout; any other version leaves conv_buf unchanged.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If MyBase.Table_Version = 2 Then
            Me.CopyDataVer2(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim conv_step As Integer
        ' Positions start at 1: StirFlag at 1, Dummy at 2, Stir_Dev at 3 taking two positions,
        ' stir_Duration at 5.
        conv_step = 1
        Utilities.ElementConverterA(conv_buf, stir_fan.StirFlag, data_direction, conv_step) : conv_step = conv_step + 1
        ' Dummy holds position 2 so that Stir_Dev starts at 3.
        Utilities.ElementConverterA(conv_buf, stir_fan.Dummy, data_direction, conv_step) : conv_step = conv_step + 1
        Utilities.ElementConverterA(conv_buf, stir_fan.Stir_Dev, data_direction, conv_step) : conv_step = conv_step + 2
        Utilities.ElementConverterA(conv_buf, stir_fan.stir_Duration, data_direction, conv_step)
    End Sub
    ''' <summary>
    ''' Empty body, so this always returns False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        '******************************************************************************************
        ' purpose: The Method enables setting different presentation style foreach 
        '          defined cell in the DataGrid Object
        '          also here you can determine the cell format for each cell or column              
        ' Imports: DataGrid as a flexGrid object reference, the Row, Col, under use
        '          DataGrid column header string
        ' returns: presentation cell type
        ' Date:  December 2002
        ' Modification: February 2003, CB type combo
        '******************************************************************************************        
    End Function


    ''' <summary>
    ''' Empty, so the row and column counts are not set by this class.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        '******************************************************************************************
        ' purpose: The method is intended to set the number of rows and columns the DataGrid
        '          will require to show up
        ' Date : December 2002
        '******************************************************************************************        
    End Sub

    ''' <summary>
    ''' Empty, so no grid text is written from stir_fan.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        '******************************************************************************************
        ' Purpose:  Set grid text
        ' Date of Development :  November 2002
        '******************************************************************************************   
    End Sub

    ''' <summary>
    ''' Empty, so grid edits never reach stir_fan.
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
    ''' Empty, so every entered value is accepted unchecked.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                                  ByRef dg_table As datagridTable)
        '******************************************************************************************
        ' purpose: The method enables checking the table values while or before transmitting the values
        '           to Controller. This procedure is used by both the data entry program and the main application
        ' Imports: datagrid as a reference parameter to be able to change the wrong values to old correct ones        
        ' Returns: the wrong value to it's corresponding value in the help array
        ' Date: December 2002

        'Revision: November 2005, the procedure is not sending a message with the correct 
        ' values when the value is lower or higher than requested but displays (without a default value) when the value
        ' is minus or non numeric 
        ' -------------------------------------------------------------------------------
        '******************************************************************************************               
    End Sub
End Class
