Imports System.Collections.Generic
Imports SolnoLio
Imports DalnoMex
''' <summary>
''' Table for command 109. Its rows depend on m_objControlMode.MinMaxLevel: the two delay rows
''' always show, a difference row shows in soft-min and flex-weight modes, and a choice combo row
''' shows in soft-min mode only.
''' </summary>
Public Class Sys_MinMaxLevel
    Inherits cTable
    ' the class holds the Sys_MinMaxLevel structure
    ''' <summary>
    ''' holds structure Sys_MinMaxLevel_Struct
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_objSys_MinMaxLevel_Struct As Sys_MinMaxLevel_Struct

    ''' <summary>
    ''' holds structure ControlMode
    ''' </summary>
    Dim m_objControlMode As ControlMode

    ''' <summary>
    '''initiate object 4addr. 0X6D
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 109
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    ''' <summary>
    ''' this method handle the list of form objects
    ''' initiate table values
    ''' 1.enum control mode
    ''' 2.Sys_MinMaxLevel_Struct
    ''' </summary>
    ''' <param name="TablePreferncesSet"></param>
    ''' <param name="RelatedObjects"></param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        ' The loop below reads _RelatedObjects, so the base call has to come first.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To CType(_RelatedObjects, List(Of Object)).Count - 1
            Dim objEnumClassType As Type = _RelatedObjects(i).GetType
            ' Objects are matched by type name, and any other type is ignored. If a type is not in
            ' the list, its field keeps its default value.
            Select Case objEnumClassType.Name
                Case "Sys_MinMaxLevel_Struct"
                    m_objSys_MinMaxLevel_Struct = _RelatedObjects(i)
                Case "ControlMode"
                    m_objControlMode = _RelatedObjects(i)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' copy the value from the com in half world
    ''' to the structure with full world and opposite
    ''' </summary>
    ''' <param name="data_direction"></param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 has a layout. For any other version, the buffer and the structure are
        ' left as they are.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    '''  this method init table values
    '''1.Temp_Choice
    '''2. MM_Dummy
    '''3.High_Level_Delay
    '''4. Low_Level_Delay
    '''5.Soft_Diff
    ''' </summary>
    ''' <param name="data_direction">holds enum dara direction</param>
    ''' <remarks></remarks>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' All five fields share bytes_cnt in this fixed order, MM_Dummy included. Adding, removing
        ' or reordering a call shifts every later field in conv_buf. The same sequence serves both
        ' directions.
        Dim bytes_cnt As Integer = 1
        Utilities.ElementConverter(conv_buf, m_objSys_MinMaxLevel_Struct.Temp_Choice, _
                                      data_direction, bytes_cnt, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSys_MinMaxLevel_Struct.MM_Dummy, _
                                      data_direction, bytes_cnt, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSys_MinMaxLevel_Struct.High_Level_Delay, _
                                      data_direction, bytes_cnt, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSys_MinMaxLevel_Struct.Low_Level_Delay, _
                                      data_direction, bytes_cnt, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSys_MinMaxLevel_Struct.Soft_Diff, _
                                      data_direction, bytes_cnt, IsBigEndian)
    End Sub

    ''' <summary>
    ''' initiate invisible objects
    ''' initiate visible objects
    ''' initiate soft min
    ''' initiate color list
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks>7/6/2014</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    '''initiate invisible objects
    ''' initiate visible objects
    ''' initiate soft min
    ''' initiate color list
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The delays are whole numbers. Row 2 gets one decimal, but only in the modes that show
        ' it.
        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(1, 1) = "{0:0}"


        Select Case m_objControlMode.MinMaxLevel
            Case LevelControl.CM_SoftMin
                ' Entries are added as index 0 and then index 1. This matches the
                ' "PPE_Min_Max_Combo" & Temp_Choice lookup used when the grid is filled.
                dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
                dg_display.ComboCellList(3, 1) = Language("PPE_Min_Max_Combo0")
                dg_display.ComboCellList(3, 1) = Language("PPE_Min_Max_Combo1")
                dg_display.CellFormat(2, 1) = "{0:0.0}"
            Case LevelControl.CM_ByFlexWeight
                dg_display.CellFormat(2, 1) = "{0:0.0}"
        End Select

        Return True
    End Function

    ''' <summary>
    ''' this method handle row and columns number
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            ' This must run before UpdateDataGridVer1, because its label loop runs up to
            ' m_intTableTotalRows.
            Select Case m_objControlMode.MinMaxLevel
                Case LevelControl.CM_SoftMin
                    m_intTableTotalRows = 4
                Case LevelControl.CM_ByFlexWeight
                    m_intTableTotalRows = 3
                Case Else
                    m_intTableTotalRows = 2
            End Select
        End If
    End Sub

    ''' <summary>
    ''' convert data from structure to data table
    ''' add help array function
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks>7/6/2014</remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    '''convert data from structure to data table
    ''' add help array function
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        With m_objSys_MinMaxLevel_Struct
            For i = 1 To m_intTableTotalRows
                ' Labels start at PPE_Set_Point15. Row 0 gets 15, and a four-row soft-min table
                ' ends at 18.
                dg_table(i - 1, 0) = Language("PPE_Set_Point" & (i + 14))
            Next
            dg_table(0, 1) = .High_Level_Delay
            dg_table(1, 1) = .Low_Level_Delay
            Select Case m_objControlMode.MinMaxLevel
                Case LevelControl.CM_SoftMin
                    ' The stored difference is shown through DiffToView and saved back through
                    ' DiffToTransmit.
                    dg_table(2, 1) = DiffToView(.Soft_Diff)
                    dg_table(3, 1) = Language("PPE_Min_Max_Combo" & .Temp_Choice)
                Case LevelControl.CM_ByFlexWeight
                    dg_table(2, 1) = DiffToView(.Soft_Diff)
            End Select

        End With
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' update structure from the data table
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <param name="dg_display"></param>
    ''' <param name="AbortTransmit"></param>
    ''' <remarks>7/6/2014</remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    '''  update structure from the data table
    '''  init structure members.
    '''  using diiftotransmut method
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <param name="dg_display"></param>
    ''' <remarks>7/6/2014</remarks>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        With m_objSys_MinMaxLevel_Struct
            .High_Level_Delay = dg_table(0, 1)
            .Low_Level_Delay = dg_table(1, 1)
            ' In the other modes, Soft_Diff and Temp_Choice keep the values last copied from the
            ' buffer.
            Select Case m_objControlMode.MinMaxLevel
                Case LevelControl.CM_SoftMin
                    .Soft_Diff = DiffToTransmit(dg_table(2, 1))
                    .Temp_Choice = dg_display(3, 1)
                Case LevelControl.CM_ByFlexWeight
                    .Soft_Diff = DiffToTransmit(dg_table(2, 1))
            End Select
        End With
    End Sub

    ''' <summary>
    '''  this method call value validation method
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                             ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' This method handle value validation
    ''' </summary>
    ''' <param name="row_num">holds table row number</param>
    ''' <param name="col_num">holds table column number</param>
    ''' <param name="dg_table">holds datagrid table reference</param>
    ''' <remarks>30/6/2014</remarks>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim val As Object = dg_table(row_num, col_num)

        ' Row 3 is the combo cell. Its value comes from a fixed list, so it gets no range check.
        If row_num = 3 Then Exit Sub
        ' An empty entry reverts to the last accepted value, which is kept in help_array.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If Not CheckMinus(val) Or Not IsNumeric(val) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                Select Case row_num

                    Case 0, 1
                        min = 10
                        max = 300
                    Case 2
                        ' The limits 0.0 to 50.0 are in stored units. They go through DiffToView
                        ' so they compare against the displayed value.
                        min = DiffToView(0.0)
                        max = DiffToView(50.0)
                End Select

                If Not CheckMinMaxValue(val, min, max) Then
                    ShowMinMaxMsg(Language("PPE_Message3"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    ' Recording the accepted value makes it the one restored after a later
                    ' rejection.
                    help_array(row_num, col_num) = val
                End If

            End If
        End If
    End Sub


End Class
