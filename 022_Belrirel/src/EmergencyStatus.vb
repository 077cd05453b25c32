' Reads a block of emergency readings (two battery states, on and off cycle counts, a set point
' and two temperatures) through conv_buf and shows them in a read-only grid of seven rows and two
' columns. InitializeTable must run first, because it picks the SwitchCards object out of the
' related objects. Both display paths then ask that object whether entries 7 and 8 are RTD cards.
' Only table version 1 is handled. UpdateStruct leaves the structure untouched, so grid edits
' never reach it.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Field order here matches the order in which CopyDataVer1 converts the fields. Each array covers
''' indexes 0 and 1, one slot per sensor.
''' </summary>
Friend Structure EmergencyStatus_Struct
    <VBFixedArray(1)> Public Battery() As Byte
    Public Cycle_On As Int16
    Public Cycle_Off As Int16
    Public P_Set As Single
    <VBFixedArray(1)> Public temp() As Single

    ''' <summary>
    ''' Must run before the arrays are used, because array fields of a structure start as Nothing.
    ''' ReDim (1) gives each array two elements, indexes 0 and 1.
    ''' </summary>
    Public Sub Initialize()
        ReDim Battery(1)
        ReDim temp(1)
    End Sub

End Structure

Public Class EmergencyStatus
    Inherits cTable

    ''' <summary>
    ''' Held by value; filled by CopyDataVer1 and read by UpdateDataGridVer1.
    ''' </summary>
    Private emerg As EmergencyStatus_Struct
    ''' <summary>
    ''' Set in InitializeTable, and both display methods index into it. It stays Nothing if no
    ''' related object has the runtime type name SwitchCards.
    ''' </summary>
    Private m_objSwitchCards As SwitchCards

    Public Sub New()
        m_intTableCommandID = 78
        ' Allocates the two-element arrays before CopyData can write into them.
        emerg.Initialize()
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim NumberOfRelatedObjects As Integer

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        ' Used as the loop's upper bound, so an empty list gives -1 and the loop body never runs.
        NumberOfRelatedObjects = DirectCast(_RelatedObjects, List(Of Object)).Count - 1

        For i As Integer = 0 To NumberOfRelatedObjects
            ' Matching is by exact runtime type name, so a subclass of SwitchCards is not picked
            ' up; if several objects match, the last one wins.
            Dim objName As String = DirectCast(_RelatedObjects, List(Of Object)).Item(i).GetType().Name
            Select Case objName
                Case "SwitchCards"
                    m_objSwitchCards = DirectCast(_RelatedObjects, List(Of Object)).Item(i)
            End Select
        Next


    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Any other version leaves both the buffer and the structure untouched.
        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
        End If


    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer

        ' Conversion starts at position 1 and every call gets the same i, so the fields are taken
        ' in this fixed order: Battery(0), Battery(1), Cycle_On, Cycle_Off, P_Set, temp(0),
        ' temp(1).
        i = 1
        Utilities.ElementConverter(conv_buf, emerg.Battery(0), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, emerg.Battery(1), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, emerg.Cycle_On, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, emerg.Cycle_Off, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, emerg.P_Set, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, emerg.temp(0), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, emerg.temp(1), data_direction, i, IsBigEndian)

    End Sub

    Public Overloads Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim bInitSuccssesful As Boolean

        ' For any version other than 1 the flag keeps its default of False, so the caller sees a
        ' failed preparation.
        If (Table_Version = 1) Then
            bInitSuccssesful = DisplayDataGridVer1(dg_display)
        Else
            'Implement for next versions
        End If

        Return bInitSuccssesful

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        ' With no RTD card in either entry there is nothing to show, so the user gets an
        ' information box and the grid is not prepared. VB And evaluates both comparisons.
        If m_objSwitchCards(7) <> RelayCardType.RTD_CARD And m_objSwitchCards(8) <> RelayCardType.RTD_CARD Then
            MessageBox.Show(Language("PPE_Massage_Backup"), m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' The whole grid is read-only, which fits UpdateStruct and ValueValidation doing nothing.
        dg_display.TheDataGrid.ReadOnly = True

        ' One-decimal pattern for cells (0,1) and (2,1), where UpdateDataGridVer1 puts the first
        ' temperature and the set point; under this pattern 21.46 would appear as 21.5.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            ' Seven rows: temperatures in rows 0 and 1, set point in row 2, battery states in rows
            ' 3 and 4, cycle on and cycle off in rows 5 and 6.
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 7
        Else
            'Implement for next versions
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else
            'Implement for next versions
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        ' Refreshes the switch card data first, so the RTD checks below use the current card
        ' types.
        m_objSwitchCards.CopyData(DataDirection.GetData)

        ' Same check as in DisplayDataGridVer1; returning here leaves the table with no labels or
        ' values.
        If m_objSwitchCards(7) <> RelayCardType.RTD_CARD And m_objSwitchCards(8) <> RelayCardType.RTD_CARD Then
            Return
        End If

        For i = 0 To m_intTableTotalRows - 1
            ' Label keys are built by appending the row number, so row 4 uses
            ' PPE_Emergency_Status4.
            dg_table.AddData(Language("PPE_Emergency_Status" + CStr(i)), i, 0)
        Next

        ' Exactly one of the three branches runs. A sensor whose card is not RTD gets the n/a text
        ' in both its temperature row and its battery row.
        If m_objSwitchCards(7) = RelayCardType.RTD_CARD And m_objSwitchCards(8) <> RelayCardType.RTD_CARD Then
            'm_objSwtich cards (7)= Sensor1=Heating
            If emerg.temp(0) = 100 Then 'Errr=100 skip 
                dg_table.AddData(Language("PP_na"), 0, 1)
            Else
                dg_table.AddData(TempToView(emerg.temp(0)), 0, 1)
            End If

            ' Battery codes 0, 1 and 2 each map to their own text; any other code leaves row 3
            ' unset.
            If emerg.Battery(0) = 0 Then
                dg_table.AddData(Language("PPE_Emergency_Status_Batt0"), 3, 1)
            ElseIf emerg.Battery(0) = 1 Then
                dg_table.AddData(Language("PPE_Emergency_Status_Batt1"), 3, 1)
            ElseIf emerg.Battery(0) = 2 Then
                dg_table.AddData(Language("PPE_Emergency_Status_Batt2"), 3, 1)
            End If
            'Sensor 2 does not exist
            dg_table.AddData(Language("PP_na"), 1, 1)
            dg_table.AddData(Language("PP_na"), 4, 1)

        ElseIf m_objSwitchCards(7) <> RelayCardType.RTD_CARD And m_objSwitchCards(8) = RelayCardType.RTD_CARD Then
            'm_objSwtich cards (8)= Sensor2=Cooling
            If emerg.temp(1) = 100 Then 'Errr=100 skip 
                dg_table.AddData(Language("PP_na"), 1, 1)
            Else
                dg_table.AddData(TempToView(emerg.temp(1)), 1, 1)
            End If

            If emerg.Battery(1) = 0 Then
                dg_table.AddData(Language("PPE_Emergency_Status_Batt0"), 4, 1)
            ElseIf emerg.Battery(1) = 1 Then
                dg_table.AddData(Language("PPE_Emergency_Status_Batt1"), 4, 1)
            ElseIf emerg.Battery(1) = 2 Then
                dg_table.AddData(Language("PPE_Emergency_Status_Batt2"), 4, 1)
            End If

            'Sensor 1 does not exist
            dg_table.AddData(Language("PP_na"), 0, 1)
            dg_table.AddData(Language("PP_na"), 3, 1)

        ElseIf m_objSwitchCards(7) = RelayCardType.RTD_CARD And m_objSwitchCards(8) = RelayCardType.RTD_CARD Then

            ' Both cards are RTD, so index i handles sensor i: its temperature goes to row i and
            ' its battery state to row i + 3. Sensor 1 therefore fills rows 1 and 4.
            For i = 0 To 1
                If emerg.temp(i) = 100 Then 'Errr=100 skip 
                    dg_table.AddData(Language("PP_na"), i, 1)
                Else
                    dg_table.AddData(TempToView(emerg.temp(i)), i, 1)
                End If


                If emerg.Battery(i) = 0 Then
                    dg_table.AddData(Language("PPE_Emergency_Status_Batt0"), i + 3, 1)
                ElseIf emerg.Battery(i) = 1 Then
                    dg_table.AddData(Language("PPE_Emergency_Status_Batt1"), i + 3, 1)
                ElseIf emerg.Battery(i) = 2 Then
                    dg_table.AddData(Language("PPE_Emergency_Status_Batt2"), i + 3, 1)
                End If
            Next
        End If

        ' These three rows are filled whatever the card mix, as long as at least one RTD card
        ' passed the check above.
        dg_table.AddData(TempToView(emerg.P_Set), 2, 1)
        dg_table.AddData(emerg.Cycle_On, 5, 1)
        dg_table.AddData(emerg.Cycle_Off, 6, 1)


    End Sub

    ''' <summary>
    ''' Empty: nothing from the grid is copied back into emerg, which changes only through CopyData.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    ''' <summary>
    ''' Empty, so no cell is ever checked; the grid is read-only in any case.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
