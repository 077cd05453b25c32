' Fills a read-only hardware check grid of ten rows and three columns: labels in column 0,
' statuses and card counts in column 1, and those counts times five in column 2. InitializeTable
' must run first, because it picks the plug-and-play, pressure test and switch card objects out of
' the related objects. PrepareGridForDisplay and ConvertDataFromStructureToDataTable then read
' those fields with no Nothing check. Statuses come from plug-and-play flags, the default indexer
' values Me(72) through Me(77) and the pressure reading. UpdateStruct and ValueValidation are
' empty, so no cell is ever written back.
Imports SolnoLio
Imports DalnoMex
Public Class InputChannel

    Inherits AlarmStatus

#Region "Declarations"

    ''' <summary>
    ''' Number of rows, 1 through 5, that PrepareGridForDisplay gives check box cells in column 1;
    ''' row 0 is decided separately.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 5
    Private m_objPandP As PlugAndPlay
    Private m_objPressureTest As PressureTest
    Private m_objPressureCard As PressureCardFailedFlag
    Private m_objRelayCard As RelayCards
    Private m_objSwitchCards As SwitchCards

#End Region


    Sub New()

        ' Column headers are shown, with their texts set from the language collection in
        ' PrepareGridForDisplay.
        Me._ShowColumnsHeader = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Int32 = 0 To Me._RelatedObjects.Count - 1

            ' Matching is on the exact runtime type name. An object whose class has any other
            ' name, a subclass included, is skipped and its field stays Nothing, and when two
            ' objects share a name the later one wins.
            Select Case Me._RelatedObjects(i).GetType().Name

                Case "PlugAndPlay"
                    Me.m_objPandP = Me._RelatedObjects(i)

                Case "PressureTest"
                    Me.m_objPressureTest = Me._RelatedObjects(i)

                Case "PressureCard"
                    Me.m_objPressureCard = Me._RelatedObjects(i)

                Case "RelayCards"
                    Me.m_objRelayCard = Me._RelatedObjects(i)

                Case "SwitchCards"
                    Me.m_objSwitchCards = Me._RelatedObjects(i)

            End Select

        Next
    End Sub

#Region "Display"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Int32

        ' With three columns this reads keys PPE_Hard_Check_Head0 to PPE_Hard_Check_Head2; the
        ' count comes from SetRowsAndColsNum.
        For i = 0 To Me.m_intTableTotalColumns - 1 'Adds the column header according to the language collection
            dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Me.Language("PPE_Hard_Check_Head" & CStr(i)))
        Next

        dg_display.TheDataGrid.ReadOnly = True

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ' Rows 1 to 5 of column 1 get check boxes; rows 6 to 9 keep plain cells for the card
        ' counts.
        For i = 1 To ARRAY_SIZE
            dg_display.CellPresentation(i, 1) = New DataGridViewCheckBoxCell
        Next

        ' Row 0 gets a check box whenever at least one of Digital(0) and Digital(1) is zero, since
        ' the three branches cover every such case; with both nonzero, for example 1 and 1, it
        ' keeps its default cell.
        If (m_objPandP.Digital(0) <> 0 And m_objPandP.Digital(1) = 0) Then ' 24.02.08 there is no wheel
            dg_display.CellPresentation(0, 1) = New DataGridViewCheckBoxCell
        ElseIf (m_objPandP.Digital(0) = 0 And m_objPandP.Digital(1) <> 0) Then
            dg_display.CellPresentation(0, 1) = New DataGridViewCheckBoxCell
        ElseIf (m_objPandP.Digital(0) = 0 And m_objPandP.Digital(1) = 0) Then
            dg_display.CellPresentation(0, 1) = New DataGridViewCheckBoxCell
        End If

        Return True
    End Function

#End Region

#Region "Size Struct"

    Public Overrides Sub SetRowsAndColsNum()

        ' Ten rows match the label keys PPE_Hard_Check0 to PPE_Hard_Check9 and the rows 0 to 9
        ' filled in ConvertDataFromStructureToDataTable.
        Me.m_intTableTotalRows = 10
        Me.m_intTableTotalColumns = 3
    End Sub

#End Region

#Region "Convertion From Struct to Datatable"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        Dim i As Int32
        Dim ScaleSelected As Byte
        Dim NumOfScale1 As Integer
        Dim NumOfScale2 As Integer
        Dim NumOfPressure2 As Integer
        Dim NumOfPressure3 As Integer

        For i = 0 To m_intTableTotalRows - 1

            dg_table.AddData(Me.Language("PPE_Hard_Check" & CStr(i)), i, 0)
        Next

        '----------------------------- Row 0 --------------------------------
        'Sysleds: plugandplay for AInput, pressurecard for fail
        dg_table.AddData(0, 0, 1)
        ' Rows 2 and 3 keep this 0 when AnalogOut or Scales is zero; rows 0, 1 and 4 are
        ' overwritten below in every case.
        dg_table.AddData(0, 1, 1)
        dg_table.AddData(0, 2, 1)
        dg_table.AddData(0, 3, 1)
        dg_table.AddData(0, 4, 1)

        'Sysleds: WOut, Output #4, #16
        'Sysleds: WeatherStation[1..30]
        'Sysleds: TC[1..30]
        'Sysleds: ~Pressure


        ScaleSelected = 0

        ' Counts scales 1 and 2 whose plug-and-play entry is nonzero and whose Me(72) or Me(73) is
        ' not 1, giving 0 to 2. For example, entries 1 and 1 with Me(72)=0 and Me(73)=1 give 1.
        If (m_objPandP(1) <> 0) And Me(72) <> 1 Then ScaleSelected = ScaleSelected + 1
        If (m_objPandP(2) <> 0) And Me(73) <> 1 Then ScaleSelected = ScaleSelected + 1
        ' This indexer write replaces the 0 placed earlier at row 0, column 1.
        dg_table(0, 1, -1) = ScaleSelected    'Selected Scale


        'Sysleds: scale[1,2].output
        'Sysleds: scale[1,2].AlarmOut
        'BitSysled(BB_Scale1_Feed_rate): ScaleNum=1
        If (m_objPandP.AnalogOut <> 0) Then   'Dac Output
            ' A 1 read from Me(76) yields 0 in row 2, and any other value yields 1; row 3 below
            ' does the same with Me(77).
            If (Me(76) <> 1) Then
                dg_table.AddData(1, 2, 1) '? alarm
            Else
                dg_table.AddData(0, 2, 1) 'OK
            End If
        End If

        If (m_objPandP.Scales <> 0) Then    'Checks Scale 
            If (Me(77) <> 1) Then
                dg_table.AddData(1, 3, 1)  '?
            Else
                dg_table.AddData(0, 3, 1)
            End If
        End If


        ' These branches test Digital for exactly 1, unlike the nonzero tests in
        ' PrepareGridForDisplay, so a value such as 2 falls to the last branch and writes 0. With
        ' both cards present but Me(74) or Me(75) not 1, the cell gets 2 rather than 1.
        If (m_objPandP.Digital(0) = 1 And m_objPandP.Digital(1) = 0) Then 'There is only Pressure Card 0'
            If Me(74) = 1 Then
                dg_table.AddData(0, 1, 1) 'Ok
            Else
                dg_table.AddData(1, 1, 1) '? negative logic
            End If
        ElseIf (m_objPandP.Digital(0) = 0 And m_objPandP.Digital(1) = 1) Then 'there is only Pressure Card 1
            If Me(75) = 1 Then
                dg_table.AddData(0, 1, 1) 'OK
            Else
                dg_table.AddData(1, 1, 1) '?
            End If
        ElseIf (m_objPandP.Digital(0) = 1 And m_objPandP.Digital(1) = 1) Then 'Both 0 & 1
            If (Me(74) = 1) And (Me(75) = 1) Then
                dg_table.AddData(0, 1, 1) 'OK
            Else
                dg_table.AddData(2, 1, 1) 'Light Brown 
            End If
        Else
            dg_table.AddData(0, 1, 1) 'if I dont have pressure cards then this test is not relevant and I'll write OK
        End If


        ' The test is strictly greater, so a reading of exactly 75 writes 0.
        If m_objPressureTest.Pressure > 75 Then
            dg_table.AddData(1, 4, 1) 'On
        Else
            dg_table.AddData(0, 4, 1) 'Off
        End If


        'Sysleds: InputsAlarm
        dg_table.AddData(m_objPandP.Alarm, 5, 1)
        '-------------------RELAY CARDS---------------

        NumOfScale1 = 0         'Scale1
        NumOfScale2 = 0         'Scale2
        NumOfPressure2 = 0      'DoubleOutput
        NumOfPressure3 = 0      'TrippleOutput


        ' Slots 1 to 8 are checked. Each of the four tests runs for every slot, and a card of any
        ' other type adds to no counter.
        For i = 1 To 8 'Old Code take 8 
            If m_objSwitchCards.CardsType(i) = RelayCardType.Scale Then _
            NumOfScale1 = NumOfScale1 + 1
            If m_objSwitchCards.CardsType(i) = RelayCardType.Scale2 Then _
            NumOfScale2 = NumOfScale2 + 1
            If m_objSwitchCards.CardsType(i) = RelayCardType.PressureTransducerValve2 Then _
            NumOfPressure2 = NumOfPressure2 + 1
            If m_objSwitchCards.CardsType(i) = RelayCardType.PressureTransducerValve3 Then _
            NumOfPressure3 = NumOfPressure3 + 1
        Next

        'C_BU_O_NumOfRelayCards(1..4)  .CardsType

        dg_table.AddData(NumOfPressure3, 6, 1)
        ' Rows 7 to 9 take the Scale, Scale2 and PressureTransducerValve2 counts, after the
        ' PressureTransducerValve3 count in row 6, an order that differs from the counters'
        ' declarations.
        dg_table.AddData(NumOfScale1, 7, 1)
        dg_table.AddData(NumOfScale2, 8, 1)
        dg_table.AddData(NumOfPressure2, 9, 1)

        'This line prints data in column 2
        dg_table.AddData(NumOfPressure3 * 5, 6, 2)
        ' Column 2 is each count times five; two Scale cards, for example, put 2 in row 7 column 1
        ' and 10 in column 2.
        dg_table.AddData(NumOfScale1 * 5, 7, 2)
        dg_table.AddData(NumOfScale2 * 5, 8, 2)
        dg_table.AddData(NumOfPressure2 * 5, 9, 2)

    End Sub

#End Region

#Region "Update Struct"

    ''' <summary>
    ''' Left empty, so AbortTransmit keeps its incoming value.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                           ByRef dg_display As datagridDisplay, _
                                           Optional ByRef AbortTransmit As Boolean = False)
    End Sub

#End Region

#Region "DataValidation"

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, _
                                              ByVal col_num As Integer, _
                                              ByRef dg_table As datagridTable)

    End Sub

#End Region

End Class
