' Keeps ten lighting intervals and exchanges them with conv_buf and with a grid of ten rows and
' three columns. Each interval is a from time and a to time stored as Shorts. The constructor sets
' command ID 78, and InitializeTable then picks 78 or 57 from the RSW2Type of the preferences. All
' data work runs only for Table_Version 1: CopyData fills m_structLight,
' ConvertDataFromStructureToDataTable shows it with a 1-based line number, and UpdateStruct parses
' edited times back with FromTimeToNum.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio


Partial Public Class ControlLight
    Inherits cRSW2Table

    '===========================================================================
    Structure Light_Struct
        Dim FromTime As Short
        Dim ToTime As Short
    End Structure

    '===========================================================================
    Private Const LIGHT_LINE As Integer = 10

    '===========================================================================
    Dim m_structLight(LIGHT_LINE - 1) As Light_Struct

    Dim m_dgt As datagridTable

    '===========================================================================
    Public Sub New()
        MyBase.New()
        MyBase.enable_send_to = True

        ' This is the default ID until InitializeTable sets the final one.
        m_intTableCommandID = 78

    End Sub

    '===========================================================================
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        ' TablePreferncesSet is typed Object, so RSW2Type is read late-bound. An object without
        ' that member makes this line fail at run time.
        Select Case TablePreferncesSet.RSW2Type
            Case RSW2_TYPES.RSW2_PID
                m_intTableCommandID = 78
            ' Every type other than RSW2_PID, including values this Select does not list, gets 57.
            Case Else
                m_intTableCommandID = 57
        End Select

        ' The ID is assigned before this call, so the base initialization already sees the chosen
        ' value.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


    End Sub
    '===========================================================================
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' index starts at 1 and is shared by both calls for each line, giving FromTime then ToTime
        ' per line in both directions.
        Dim I As Byte, index As Integer = 1

        For I = 0 To (LIGHT_LINE - 1)
            ElementConverter(conv_buf, m_structLight(I).FromTime, data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_structLight(I).ToTime, data_direction, index, IsBigEndian)
        Next

    End Sub

    '===========================================================================
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If MyBase.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 0 is the generated line number, which UpdateStructVer1 does not read.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        ' The loop starts at 0, so all three headers come from RSW2_Bre_Feeding_Col0 to
        ' RSW2_Bre_Feeding_Col2, including the line-number column.
        For I As Integer = 0 To (m_intTableTotalColumns - 1)
            dg_display.TheDataGrid.Columns(I).HeaderText = Language("RSW2_Bre_Feeding_Col" & I).ToString
            dg_display.ColumnAlignment(I) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True

    End Function

    '===========================================================================
    Public Overrides Sub SetRowsAndColsNum()

        MyBase.m_intTableTotalColumns = 3 : MyBase.m_intTableTotalRows = LIGHT_LINE
    End Sub

    '===========================================================================
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    '===========================================================================
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        For I As Integer = 0 To (MyBase.m_intTableTotalRows - 1)
            dg_table.AddData(I + 1, I, 0)
            dg_table.AddData(FromNumToTime(m_structLight(I).FromTime), I, 1)
            dg_table.AddData(FromNumToTime(m_structLight(I).ToTime), I, 2)
        Next

        ' Update Value Help information
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    '===========================================================================
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                              ByRef dg_display As datagridDisplay, _
                              Optional ByRef AbortTransmit As Boolean = False)

        If MyBase.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, _
                              ByVal dg_display As datagridDisplay)

        For I As Integer = 0 To (MyBase.m_intTableTotalRows - 1)
            ' Each of the ten rows overwrites its entry from columns 1 and 2, and column 0 is
            ' ignored.
            m_structLight(I).FromTime = FromTimeToNum(CStr(dg_table.Item(I, 1)))
            m_structLight(I).ToTime = FromTimeToNum(CStr(dg_table.Item(I, 2)))
        Next

    End Sub


    '===========================================================================
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, _
                                                 ByVal col_num As Integer, _
                                                 ByRef dg_table As datagridTable)
        ' Only version 1 tables are checked, through ValueValidationVer1.
        If MyBase.Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

End Class
