' Lets the user add eggs and hatchings for the current growth day and keeps the daily totals shown
' beside them up to date. InitializeTable binds HatchesHistory and the EggUpdate and HatchUpdate
' tables, then points both histories at the growth day's record. The grid alternates an add row
' with a read-only daily total row. Each accepted addition recomputes the total below it from the
' loaded snapshot. UpdateStruct and TransmitData then send the two totals through the update
' tables.
Imports System.Windows.Forms

Public Class ManagementEggs

    Inherits NewHistoryEggs

    Protected m_intMortality As Short
    Protected m_intCulled As Short
    Private m_objEggUpdate As EggUpdate
    Private m_objHatchUpdate As HatchUpdate

#Region "General Table Functions"

    ''' <summary>
    ''' HatchesHistory must be among the related objects, because its PCTableIndex is set below
    ''' without a null check.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To _RelatedObjects.Count - 1

            Select Case _RelatedObjects(i).GetType.Name
                Case "HatchesHistory"
                    m_ObjRelaytedData = _RelatedObjects(i)
                Case "EggUpdate"
                    m_objEggUpdate = _RelatedObjects(i)
                Case "HatchUpdate"
                    m_objHatchUpdate = _RelatedObjects(i)
            End Select

        Next

        ' Worked example: with a record size of 8 and growth day 10, the related history reads
        ' from index 80. This table steps back to 72, so a controller index of 80 gives (80 - 72)
        ' / 8 = 1 record to read.
        m_intCurrentPCIndex = CLng(m_intRecordSize * m_intGrowthDay)
        m_ObjRelaytedData.PCTableIndex = m_intCurrentPCIndex
        m_intCurrentPCIndex -= m_intRecordSize
        ' The records to read were counted from the PC index before this step: only this day's.
        m_intTotalNofRecordsToComplete = CInt((m_intCurrentControllerIndex - m_intCurrentPCIndex) / m_intRecordSize)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Rows 1 and 3 hold the daily totals and are only changed through the add rows above them.
        dg_display.TheDataGrid.Rows(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(3).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2"))

        Return True

    End Function

#End Region

#Region "Table Specific Functions"

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 4

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = CStr(Language("AddEggs"))
        ' Add rows start at 0 on every load, so an addition is never carried over into the next
        ' display.
        dg_table(0, 1) = 0

        dg_table(1, 0) = CStr(Language("DailyEggs"))
        ' Both totals are the accumulated values of the current growth day's record, read from
        ' this table and from the hatches history.
        dg_table(1, 1) = Me(m_intGrowthDay).DatAccumulate

        dg_table(2, 0) = CStr(Language("AddHatching"))
        dg_table(2, 1) = 0

        dg_table(3, 0) = CStr(Language("DailyHatching"))
        dg_table(3, 1) = m_ObjRelaytedData(m_intGrowthDay).DatAccumulate

        ' The snapshot keeps the loaded daily totals, and validation adds new entries to those
        ' totals rather than to the values currently shown.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Only the daily totals are sent, not the add rows. CShort throws on totals above 32767.
        m_objEggUpdate.DataToUpdate = CShort(dg_table(1, 1))
        m_objHatchUpdate.DataToUpdate = CShort(dg_table(3, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub

    ''' <summary>
    ''' Only the add rows 0 and 2 are handled; edits to other rows fall through with no check.
    ''' </summary>
    Protected Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim MinValue As Object
        Dim MaxValue As Object
        Dim value As Object

        MinValue = 0
        MaxValue = 0

        value = dg_table(row_num, col_num)

        ' check that the value is positive number
        If Not (DalnoMex.Utilities.CheckMinus(value)) Or Not IsNumeric(value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0, 2

                MinValue = 0
                MaxValue = 9999

                ' check that the value is in right range
                If Not (DalnoMex.Utilities.CheckMinMaxValue(value, MinValue, MaxValue)) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language("Ac2_Msg0")), MinValue, MaxValue)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                'now Validation has passed updating value in main array and calculating totaL

                help_array(row_num, col_num) = value

                ' The total is always the loaded total plus the latest entry, so re-entering
                ' replaces an addition rather than stacking it. For example, with 120 loaded,
                ' entering 30 shows 150, and changing the entry to 50 then shows 170, not 200.
                dg_table(row_num + 1, col_num) = Val(help_array(row_num + 1, col_num)) + Val(value)


        End Select

    End Sub

    ''' <summary>
    ''' Both buffers are packed before either is sent, and m_intControllerID is used as the target
    ''' instead of the Primery argument.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean

        Dim RVal As Boolean = False

        m_objEggUpdate.CopyData(Global.DalnoMex.DataDirection.DataIn)
        m_objHatchUpdate.CopyData(Global.DalnoMex.DataDirection.DataIn)

        RVal = m_objEggUpdate.TransmitData(m_intControllerID, 0)
        ' And does not short-circuit, so the hatch update is still sent after a failed egg send;
        ' True is returned only when both succeed.
        RVal = RVal And m_objHatchUpdate.TransmitData(m_intControllerID, 0)

        Return RVal

    End Function

#End Region

End Class
