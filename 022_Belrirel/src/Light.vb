' Holds a 51-record light schedule, copies it to and from a byte buffer, and shows it as an
' editable grid whose relay and dimmer columns depend on the installed hardware. InitializeTable
' picks up the relay layout and analog output objects. SetRowsAndColsNum scans them to set the
' Light_Relay and Light_Dimmer slot flags and the column count, so it must run before the display,
' fill and update methods that read those flags. Those methods all walk the columns in the same
' order: day, start time, flagged relays, then flagged dimmers. Grid row r maps to record r + 1,
' and each version-dispatching override acts only when Table_Version is 1.
Imports DalnoMex

''' <summary>
''' Light menu (2.8)
''' </summary>
Partial Public Class Light
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Records 0 to 50; the grid only shows and edits records 1 to 50, while CopyDataVer1 moves all
    ''' 51.
    ''' </summary>
    Const ARRAY_SIZE As Int16 = 51

    ''' <summary>
    ''' Light data structure
    ''' </summary>
    Private light_table(ARRAY_SIZE - 1) As Light_Struct

    ''' <summary>
    ''' Relays used for light
    ''' </summary>
    Dim Light_Relay(1) As Byte

    ''' <summary>
    ''' Dimmers used for light
    ''' </summary>
    Dim Light_Dimmer(1) As Byte

    Dim m_objRelayLayout As RelayLayout
    ''' <summary>
    ''' Its eight outputs are read by index 0 to 7, and only the values 5 and 6 mark dimmer slots 0
    ''' and 1.
    ''' </summary>
    Dim m_objAnalogOutput As AnalogOutput

    ''' <summary>
    ''' Class initialization
    ''' </summary>
    Public Sub New()
        Dim row As Integer

        'Command code
        m_intTableCommandID = 47

        'Clear the table
        For row = 0 To ARRAY_SIZE - 1
            ' Every record is initialized before any copy or grid method reads its fields by
            ' index, including record 0, which the grid never uses.
            light_table(row).Initialize()
        Next

        'Show Columns Header
        _ShowColumnsHeader = True

        'Table Name
        m_strTableName = "Menu_2_8P"

        'Enable send
        enable_send_to = True
        'Calculate structure size
        m_intRecordSize = Len(light_table(0))

    End Sub

    ''' <summary>Initizial parameter setup</summary>
    ''' <param name="TablePreferncesSet">Specific table preferences</param>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        'Call the generic sub
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' An empty list gives an upper bound of -1, so the loop body never runs and both device
        ' references stay Nothing.
        Dim obj_relatedobject_count As Integer = _RelatedObjects.Count - 1

        For i As Integer = 0 To obj_relatedobject_count
            ' Matching is on the exact runtime type name, so a derived type with another name is
            ' skipped; if two objects share a name, the last one wins.
            Select Case (_RelatedObjects(i).GetType.Name)
                Case "RelayLayout"
                    m_objRelayLayout = _RelatedObjects(i)
                Case "AnalogOutput"
                    m_objAnalogOutput = _RelatedObjects(i)
            End Select
        Next
    End Sub

    ''' <summary>Copy the data</summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Copy Version 1 structure
        If Table_Version = 1 Then
            ' Only version 1 has a layout; any other version leaves the buffer and the records
            ' untouched.
            CopyDataVer1(data_direction)
        Else

        End If
    End Sub


#Region "CopyData"


    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ''Copy the data

        ''intialize counters
        Dim row_counter As Integer = 0
        Dim element_counter = 1


        ' The fixed bound 0 to 50 equals ARRAY_SIZE - 1, so all 51 records go through the buffer
        ' whatever the grid row count.
        For index As Integer = 0 To 50 'device set is always of maximum size

            ' The order of these six calls fixes each record's layout in conv_buf: both
            ' intensities, both relay states, day, then start. Reordering them changes that
            ' layout.
            ElementConverter(conv_buf, light_table(index).Intens(0), data_direction, element_counter, Me.IsBigEndian) 'intensity for light 39
            ElementConverter(conv_buf, light_table(index).Intens(1), data_direction, element_counter, Me.IsBigEndian) 'intensity for light 40
            ElementConverter(conv_buf, light_table(index).Relay(0), data_direction, element_counter, Me.IsBigEndian) 'status for relay 39
            ElementConverter(conv_buf, light_table(index).Relay(1), data_direction, element_counter, Me.IsBigEndian) 'status for relay 40
            ElementConverter(conv_buf, light_table(index).Day, data_direction, element_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, light_table(index).start, data_direction, element_counter, Me.IsBigEndian)

        Next
    End Sub
#End Region

    ''' <summary>Configure the datagrid columns & headers</summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Any other version falls through, and the function returns False, the Boolean default.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function


#Region "DisplayDataGrid"


    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        'Write column headers
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Light0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Light1")


        'Set the columns alignment
        For i As Integer = 0 To 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:00:00}"

        ' Device columns are handed out from index 2, relays before dimmers and only for flagged
        ' slots. Header keys follow the slot rather than the column: relays use PPE_Light2 and
        ' PPE_Light3, dimmers use PPE_Light4 and PPE_Light5. For example, with Light_Relay = {0,1}
        ' and Light_Dimmer = {1,0}, column 2 gets PPE_Light3 and column 3 gets PPE_Light4.
        Dim col_pointer As Integer = 2

        'Write Relays header
        For index As Integer = 0 To 1
            If (Light_Relay(index) = 1) Then
                dg_display.TheDataGrid.Columns(col_pointer).HeaderText = Language("PPE_Light" & (index + 2))
                dg_display.ColumnAlignment(col_pointer) = DataGridViewContentAlignment.MiddleCenter
                col_pointer += 1
            End If
        Next


        'Write Dimmers header
        For index As Integer = 0 To 1
            If (Light_Dimmer(index) = 1) Then
                dg_display.TheDataGrid.Columns(col_pointer).HeaderText = Language("PPE_Light" & (index + 4))
                dg_display.ColumnAlignment(col_pointer) = DataGridViewContentAlignment.MiddleCenter
                'Set values format
                dg_display.ColumnFormat(col_pointer) = "{0:0}"
                col_pointer += 1
            End If
        Next


        'Set the relays type as boolean
        col_pointer = 2
        ' This second pass restarts at column 2 and visits only relay slots, which works because
        ' relay columns were placed first; dimmer columns keep their default cell type.
        For index As Integer = 0 To 1
            If (Light_Relay(index) = 1) Then
                'Set the column presentaion to Checkbox
                dg_display.ColumnPresentation(col_pointer) = New DataGridViewCheckBoxCell()
                col_pointer += 1
            End If

        Next


        Return True
    End Function
#End Region


    ''' <summary>Sets number of rows & columns for the datagrid based on the installed devices</summary>
    Public Overrides Sub SetRowsAndColsNum()
        ' Must run before the display, fill and update methods, since only this path sets the slot
        ' flags they read.
        If Table_Version = 1 Then
            SetRowsAndColsNumVer1()
        Else
        End If

    End Sub


#Region "SetRowsAndColsNum"
    Private Sub SetRowsAndColsNumVer1()
        ' Fifty rows, one for each of records 1 to 50, plus two fixed columns for day and start
        ' time.
        m_intTableTotalRows = 50 'max 50 rows
        m_intTableTotalColumns = 2
        Dim index As Integer

        'Light Relay
        For index = 1 To 40
            ' Each of relay positions 1 to 40 that holds a light relay sets its slot flag and adds
            ' one column.
            Dim device As Relays = m_objRelayLayout.Relay(index)
            ' The slot index is device - LIGHT1. It stays within Light_Relay(0 to 1) only while
            ' LIGHT2 is LIGHT1 + 1.
            If (device >= Relays.LIGHT1 AndAlso device <= Relays.LIGHT2) Then
                Light_Relay(m_objRelayLayout.Relay(index) - Relays.LIGHT1) = 1
                m_intTableTotalColumns += 1
            End If
        Next

        'Light dimmer

        For index = 1 To 8
            ' Analog outputs 0 to 7 are checked; a value of 5 flags dimmer slot 0 and a value of 6
            ' flags slot 1. For example, output value 6 gives Light_Dimmer(1) = 1.
            If m_objAnalogOutput(index - 1) <= 6 AndAlso m_objAnalogOutput(index - 1) >= 5 Then
                Light_Dimmer(CInt(m_objAnalogOutput(index - 1) - 5)) = 1
            End If
        Next

        ' Dimmer columns are counted per flagged slot, so two outputs with the same value add only
        ' one column.
        For index = 0 To 1
            If (Light_Dimmer(index) = 1) Then
                m_intTableTotalColumns += 1
            End If
        Next
    End Sub
#End Region

    ''' <summary>Updates the datagrid from the received data</summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else
        End If

    End Sub

#Region "UpdateDataGrid"
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        Dim i As Integer
        Dim col_pointer As Integer

        ' Record index goes to grid row index - 1, so record 1 fills row 0 and record 0 never
        ' appears.
        For index = 1 To (m_intTableTotalRows) 'copy m_intTableTotalRows records only

            dg_table.AddData(light_table(index).Day, index - 1, 0)
            dg_table.AddData(FromNumToTime(light_table(index).start), index - 1, 1)
            ' From column 2, cells follow the same relay-then-dimmer order as DisplayDataGridVer1
            ' and UpdateStructVer1; changing one order without the others puts values under the
            ' wrong headers.
            col_pointer = 2


            'copy relays
            For i = 0 To 1
                If (Light_Relay(i) = 1) Then
                    dg_table.AddData(light_table(index).Relay(i), index - 1, col_pointer)
                    col_pointer += 1
                End If
            Next

            'copy dimmers
            For i = 0 To 1
                If (Light_Dimmer(i) = 1) Then
                    dg_table.AddData(light_table(index).Intens(i), index - 1, col_pointer)
                    col_pointer += 1
                End If
            Next
        Next

        UpdateHelpArray(dg_table)

    End Sub
#End Region

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        Else
        End If
    End Sub

#Region "UpdateStruct"
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)


        Dim j As Integer
        Dim col_pointer As Integer

        ' This reverses UpdateDataGridVer1: grid row index is written back to record index + 1, so
        ' record 0 is never changed here.
        For index = 0 To (m_intTableTotalRows) - 1

            light_table(index + 1).Day = dg_table(index, 0, -1)
            light_table(index + 1).start = FromTimeToNum((dg_table(index, 1, -1)))

            col_pointer = 2

            'copy relays
            For j = 0 To 1
                If (Light_Relay(j) = 1) Then
                    ' Only the exact text "False" clears a relay; any other cell text, empty
                    ' included, stores 1.
                    If (dg_table(index, col_pointer, -1) = "False") Then
                        light_table(index + 1).Relay(j) = 0
                    Else
                        light_table(index + 1).Relay(j) = 1
                    End If
                    col_pointer += 1
                End If
            Next

            'copy dimmers

            For j = 0 To 1
                If (Light_Dimmer(j) = 1) Then
                    light_table(index + 1).Intens(j) = dg_table(index, col_pointer, -1)
                    col_pointer += 1
                End If
            Next

        Next
    End Sub
#End Region

    ''' <summary>Check if data changes by the customer are valid
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Only version 1 is validated; other versions do nothing here.
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else
        End If
    End Sub


End Class
