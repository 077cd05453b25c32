' Keeps one controller table of analog status bytes and shows its analog-output percentages as a
' read-only grid. InitializeTable must run first because it binds the related AnalogOutput table.
' ReadData refreshes that table before this one. CopyData unpacks the bytes and then passes the
' same direction on to AnalogOutput. The eight grid rows come from the unpacked out values and the
' AnalogOutput assignments.
Imports SolnoLio
Imports DalnoMex

''' <summary>
''' Mirrors the table layout of 2 light, 4 v_speed, 12 curtain, 8 var_heat and 8 out bytes (34 in
''' all), which CopyData unpacks in that order.
''' </summary>
Friend Structure AnalogStatus_Struct
    <VBFixedArray(1)> Dim light() As Byte
    <VBFixedArray(3)> Dim v_speed() As Byte
    <VBFixedArray(11)> Dim curtain() As Byte
    <VBFixedArray(7)> Dim var_heat() As Byte
    <VBFixedArray(7)> Dim out() As Byte
    ''' <summary>
    ''' A structure's arrays start as Nothing, so each ReDim gives an array the bounds from its
    ''' VBFixedArray attribute before any byte is converted.
    ''' </summary>
    Sub Initialize()
        ReDim v_speed(3)
        ReDim light(1)
        ReDim curtain(11)
        ReDim out(7)
        ReDim var_heat(7)
    End Sub
End Structure
Public Class HK_AnalogStatus
    Inherits cTable

    Private m_objAnalogOutput As AnalogOutput
    Private analog_status As AnalogStatus_Struct

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 130
        Me._ShowColumnsHeader = True
        analog_status.Initialize()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim tmp_objects As List(Of Object)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        tmp_objects = Me._RelatedObjects
        For i As Integer = 0 To tmp_objects.Count - 1
            ' Related objects are recognised by runtime type name and any other type is ignored;
            ' without an AnalogOutput in the list the field stays Nothing.
            Select Case tmp_objects.Item(i).GetType().Name
                Case "AnalogOutput" : m_objAnalogOutput = tmp_objects.Item(i)
                Case Else
            End Select
        Next
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' AnalogOutput is always read at offset 0, whatever offset is passed; if that read fails,
        ' this table is not read.
        If Not m_objAnalogOutput.ReadData(Primary, 0) Then Return False
        Return MyBase.ReadData(Primary, offset)
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' conv_counter starts at 1 and goes to every ElementConverter call, so the loops must keep
        ' the field order of the buffer.
        Dim i As Integer, conv_counter As Integer = 1

        Try

            For i = 0 To 1
                ElementConverter(conv_buf, analog_status.light(i), data_direction, conv_counter, Me.IsBigEndian)
            Next
            For i = 0 To 3
                ElementConverter(conv_buf, analog_status.v_speed(i), data_direction, conv_counter, Me.IsBigEndian)
            Next

            For i = 0 To 11
                ElementConverter(conv_buf, analog_status.curtain(i), data_direction, conv_counter, Me.IsBigEndian)
            Next

            For i = 0 To 7
                ElementConverter(conv_buf, analog_status.var_heat(i), data_direction, conv_counter, Me.IsBigEndian)
            Next

            For i = 0 To 7
                ElementConverter(conv_buf, analog_status.out(i), data_direction, conv_counter, Me.IsBigEndian)
            Next
            m_objAnalogOutput.CopyData(data_direction)
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller gets no error.
            Call Utilities.WriteErrorToFile("HK_AnalogStatus", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_HK_Analog_Output0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_HK_Analog_Output1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_HK_Analog_Output2")
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 8
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Only table version 6 fills the grid; any other version leaves it untouched.
        If Me.Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Dim i As Integer, j As Integer
        ' Every cell starts as "-----", so rows past AnalogOutCount keep that placeholder in
        ' column 1.
        For i = 0 To Me.m_intTableTotalRows - 1
            For j = 0 To Me.m_intTableTotalColumns - 1
                dg_table(i, j, -1) = "-----"
            Next
        Next

        For i = 0 To Me.m_intTableTotalRows - 1
            dg_table(i, 0, -1) = i + 1
        Next

        ' The assignment value is appended to the language key, so a value of 2 looks up
        ' "PPE_Install_Analog_Out_Combo2".
        For i = 0 To m_objAnalogOutput.AnalogOutCount - 1
            dg_table(i, 1, -1) = Language("PPE_Install_Analog_Out_Combo" & m_objAnalogOutput(i))
        Next

        For i = 0 To 7
            ' A byte of 45 is shown as "45%".
            dg_table(i, 2, -1) = analog_status.out(i) & "%"
        Next
    End Sub

    ''' <summary>
    ''' Left empty, like ValueValidation, because the grid is read-only and nothing is written back.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
