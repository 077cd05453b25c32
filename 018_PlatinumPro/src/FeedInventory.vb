' Keeps a feed inventory table of 100 date-stamped records, each holding one weight per silo.
' CopyData moves the records between a byte buffer and the struct array.
' ConvertDataFromStructureToDataTable shows them as 99 grid rows, and UpdateStruct writes edits
' back after ValueValidation has checked each cell; grid row n maps to record n+1, so record 0 is
' never displayed. InitializeTable must run first: it picks up the WeekOfFlock and ActiveSilo
' related objects, sizes each record by the silo count and builds the columns of both grids. A
' second, lower grid in m_objDtForDownGrid mirrors m_snlArrayFeedInventory in row 0, and its row
' 1, present only when no silo device is connected, marks active feed bins with "V".
Imports System.Runtime.InteropServices
Imports DalnoMex
Imports Ralsator
Imports DevicesGroupsManager
Public Class FeedInventory
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Sets the base-class table settings: 99 display rows, one for each record from 1 to 99 of the
    ''' 100-entry array, and turns on the lower grid with an empty DataTable whose columns are added
    ''' in InitializeTable.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 97
        _ShowColumnsHeader = True
        m_intTableTotalRows = 99
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
        m_enumActiveFeedBin = ActiveFeedBin.NONE
    End Sub

    Private ARRAY_SIZE As Integer = 100
    ''' <summary>
    ''' ARRAY_SIZE is declared and initialized before this field, so the array gets 100 records;
    ''' each record's silo array stays unset until InitializeTable fills it.
    ''' </summary>
    Private m_objArrayFeedInv(ARRAY_SIZE - 1) As FeedInventory_Struct
    ''' <summary>
    ''' Used to fill a blank date cell when a weight is entered. It starts as today, is replaced
    ''' from WeekOfFlock on each conversion, and is Nothing (Date.MinValue) when those fields form
    ''' no valid date.
    ''' </summary>
    Protected curr_date As Date = Date.Today
    Private _WeekOfFlock As WeekOfFlock
    Private m_objActiveFeedBin As ActiveSilo
    Private m_enumActiveFeedBin As ActiveFeedBin

    Private Structure FeedInventory_Struct
        Public D_Date As Int16
        Public Feed_Silo() As Single

        ''' <summary>
        ''' ReDim takes an upper bound, so the array gets NumOFSilos + 1 elements; InitializeTable
        ''' passes the silo count minus one, e.g. 4 silos -&gt; ReDim Feed_Silo(3) -&gt; 4 elements.
        ''' </summary>
        Public Sub New(ByVal NumOFSilos As Integer)
            ReDim Feed_Silo(NumOFSilos)
        End Sub
    End Structure

    ''' <summary>
    ''' Builds a new description of the lower grid on every read; its sizes follow the DataTable,
    ''' and only one alignment entry is given.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            Dim grid_properties As New GridProperties

            With grid_properties
                .TotalColumns = m_objDtForDownGrid.Columns.Count
                .TotalRows = m_objDtForDownGrid.Rows.Count
                .ColumnsAlignment = New List(Of DataGridViewContentAlignment)
                .ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
                .Data = m_objDtForDownGrid
            End With

            Return grid_properties
        End Get
    End Property


    ''' <summary>
    ''' Header texts for the silo columns: entry 0 is the Both/All text and entry k names bin k.
    ''' </summary>
    Private m_strListActiveFeeder As New List(Of String)

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        Dim t_name As String
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Related objects are matched by their runtime type name, so only objects of exactly the
        ' WeekOfFlock or ActiveSilo type are kept; any others are ignored.
        For index = 0 To _RelatedObjects.Count - 1
            t_name = _RelatedObjects(index).GetType().Name
            Select Case t_name
                Case "WeekOfFlock"
                    _WeekOfFlock = _RelatedObjects(index)
                Case "ActiveSilo"
                    m_objActiveFeedBin = _RelatedObjects(index)
            End Select
        Next

        ' The silo count fixes the record layout, the column count and the loop bounds used
        ' throughout this class, so it must be set before anything below.
        m_intNumberOfSilos = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.BIN_VALUE)

        For index = 0 To ARRAY_SIZE - 1
            m_objArrayFeedInv(index) = New FeedInventory_Struct(m_intNumberOfSilos - 1)
        Next

        ' With two silos the list is Both, bin1, bin2; with more, entry 0 becomes All and bins 3
        ' and 4 are added, giving five entries.
        m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})

        If m_intNumberOfSilos > 2 Then
            m_strListActiveFeeder(0) = Language("PP_ALL")
            m_strListActiveFeeder.AddRange({Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
        End If

        rows_to_display = 8
        ' One column for the row number, one for the date, then one per silo, e.g. 4 silos -> 6
        ' columns.
        m_intTableTotalColumns = m_intNumberOfSilos + 2
        m_intRecordSize = Utilities.sizeof(m_objArrayFeedInv(1))               ' size of a record (record = the data of the date taht is display in a row - in the DATA view)
        m_intTotalTableDataSize = m_intRecordSize * ARRAY_SIZE  'size of a table -With Header + End Table - according ARRAY_SIZE 

        For index = 0 To m_intTableTotalColumns - 1
            m_objDtForDownGrid.Columns.Add()
        Next

        ' Row 0 of the lower grid holds inventory values. Row 1, the active-bin row, is added only
        ' when no silo device is connected, and UpdateActiveFeedBin tests the same condition
        ' before writing to it.
        m_objDtForDownGrid.Rows.Add()
        If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.BIN_VALUE) Then
            m_objDtForDownGrid.Rows.Add()
        End If

    End Sub

    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As System.Collections.Generic.List(Of TableGridEventsHandlerDefinition))
        ' Registers one dirty-state entry for the date column (1) with no local handler; the upper
        ' level performs SetEndEditEventFlagFalse instead.
        Dim One_Handler_def As New TableGridEventsHandlerDefinition

        With One_Handler_def
            .GridEvent = DataGridViewEvents.CurrentCellDirtyStateChanged
            .EventHandler = Nothing
            .PerformActionInUpperLevel = True
            .ActionToPerform = ActionToPerformInUpperLevel.SetEndEditEventFlagFalse
            .ActionColumns = New List(Of Integer)({1})
        End With

        TableGridEventListObject.Add(One_Handler_def)

    End Sub
    ''' <summary>
    ''' Copy the data from conv_buf to m_objArrayFeedInv ARRAY
    ''' </summary>
    ''' <param name="data_direction"></param>
    ''' <remarks></remarks>

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim index1 As Integer
        ' Both directions walk the fields in the same order: for records 0 to 99, the date first
        ' and then each silo value. location is the running buffer position and starts at 1.
        Dim location As Integer = 1

        ' An exception leaves the loop, so records not yet reached keep their earlier contents;
        ' UpdateActiveFeedBin still runs afterwards.
        Try
            For index1 = 0 To ARRAY_SIZE - 1
                Utilities.ElementConverterA(conv_buf, m_objArrayFeedInv(index1).D_Date, data_direction, location)
                'Start Feed Silo
                For index = 0 To m_objArrayFeedInv(index1).Feed_Silo.Length - 1
                    Utilities.ElementConverterA(conv_buf, m_objArrayFeedInv(index1).Feed_Silo(index), data_direction, location)
                Next
            Next
        Catch ex As Exception
        End Try

        UpdateActiveFeedBin()
    End Sub

    ''' <summary>
    ''' Initialize the largest datagrid
    ''' </summary>
    ''' <remarks></remarks>

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_NumberShortcut")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Date")
            dg_display.ColumnSpecialPresentation(1, "") = Column_Special_Presentation.NONE
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

            ' Silo column k takes list entry k-1, which skips entry 0, so column 2 reads bin 1.
            For index = 2 To m_intNumberOfSilos + 1
                dg_display.TheDataGrid.Columns(index).HeaderText = m_strListActiveFeeder(index - 1)
                dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(index) = "{0:0}"
            Next

            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(1).ReadOnly = True

            ' Passes False so that row 0 of the lower grid is synced with the inventory values
            ' without calling the lower-grid update method.
            UpdateDownGrid(False)

            Return True
        Catch ex As Exception
            ' Reached when any header, alignment or format assignment above throws.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Convert the data from the m_objArrayFeedInv ARRAY (struct) into datagridTable ARRAY
    ''' </summary>
    ''' <param name="dg_table"> </param>
    ''' <remarks></remarks>

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim index1, Cntr As Integer
        Dim DateValue As Date = New Date
        Dim silo_val As Object

        Try
            Try 'To show today's date instead of '-  -'
                ' The controller stores a two-digit year. If the date fields form no valid date,
                ' curr_date is cleared.
                curr_date = New Date(_WeekOfFlock.yy + 2000, _WeekOfFlock.MM, _WeekOfFlock.dd)
            Catch ex As Exception
                curr_date = Nothing
            End Try

            ' Cntr stays one ahead of index1, so grid row r reads record r+1 for both date and
            ' weights: row 0 -> record 1, row 98 -> record 99.
            Cntr = 2
            For index1 = 0 To m_intTableTotalRows - 1
                dg_table.AddData(index1 + 1, index1, 0)

                ' IsValidDateValue fills DateValue using the default integer decoding; for version
                ' 3.01 and later the stored value is decoded again as a DOS date, and that result
                ' is shown.
                If IsValidDateValue(DateValue, index1) Then
                    If m_boolPlatinumVersion301AndUp Then
                        DateValue = Utilities.FromIntToDate_DosFormat(m_objArrayFeedInv(index1 + 2 - 1).D_Date)
                    End If
                    dg_table(index1, 1, -1) = String.Format(date_format, DateValue) 'presentation
                Else
                    ' Dates that are zero or fail to decode show "-   -". UpdateStruct and
                    ' ValueValidation compare against this exact text, so its spacing must stay
                    ' the same.
                    dg_table.AddData("-   -", index1, 1)
                End If

                For index = 2 To m_intNumberOfSilos + 1
                    silo_val = MyBase.WeightToView(m_objArrayFeedInv(Cntr - 1).Feed_Silo(index - 2), True)
                    dg_table(index1, index, -1) = silo_val 'presentation
                Next

                Cntr = Cntr + 1
            Next index1

            ' Copies the shown values into help_array, which ValueValidation writes back when it
            ' rejects an edit.
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
        End Try
    End Sub

    Private Function IsValidDateValue(ByRef DateValue As Date, index As Integer) As Boolean
        ' A stored date of 0 means no date, and it never reaches the converter.
        If m_objArrayFeedInv(index + 2 - 1).D_Date = 0 Then
            Return False
        End If

        Try
            DateValue = Utilities.FromIntToDate(m_objArrayFeedInv(index + 2 - 1).D_Date)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    '''  Convert the data from  datagridTable ARRAY into the m_objArrayFeedInv ARRAY (struct)
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <param name="dg_display"></param>
    ''' <param name="AbortTransmit"></param>
    ''' <remarks></remarks>

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Reads rows 0 to 98 back into records 1 to 99, the same row-to-record offset used for
        ' display.
        Dim index1 As Integer
        Dim DateValue As Date = New Date

        Try
            For index1 = 0 To 98
                If dg_display.Item(index1, 1) <> "-   -" Then
                    DateValue = Convert.ToDateTime(dg_display.Item(index1, 1))
                    ' The unsigned encoding is written first and then replaced by the DOS encoding
                    ' for 3.01 and later, matching the decoding choice made for display.
                    m_objArrayFeedInv(index1 + 2 - 1).D_Date = Utilities.Convert_Date_To_Unsign(DateValue)
                    If m_boolPlatinumVersion301AndUp Then
                        m_objArrayFeedInv(index1 + 2 - 1).D_Date = Utilities.Convert_Date_To_DOS(DateValue)
                    End If
                Else
                    'Convert to '-   -' string in Platinum version 3
                    m_objArrayFeedInv(index1 + 2 - 1).D_Date = 0
                End If

                For index = 2 To m_intNumberOfSilos + 1 ' 2 3 4 5 6 7 8 9
                    Dim silo_val = dg_display.Item(index1, index)
                    ' Each weight passes through WeightToTransmit before storage, the counterpart
                    ' of the WeightToView call used for display.
                    silo_val = MyBase.WeightToTransmit(silo_val)
                    m_objArrayFeedInv(index1 + 2 - 1).Feed_Silo(index - 2) = silo_val
                Next index
            Next index1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Validation of the data entered from the user to datagridTable ARRAY
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        ' Checks run in order, and each rejection writes the help_array value back into the cell:
        ' an empty cell, a decimal point, a failed CheckMinus or non-numeric text, or a value out
        ' of range.
        Dim v_min As Object = 0
        Dim v_max As Object = 0
        Dim ttt As Object = dg_table.Item(row_num, col_num)

        Try
            If dg_table.Item(row_num, col_num).ToString() = "" Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'presentation
                Exit Sub
            End If

            If InStr(1, ttt, ".") Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'presentation
                Exit Sub
            End If

            ' The date column skips the numeric checks below.
            If col_num = 1 Then ' if date Column (go check if is it valid date)
                Exit Sub
            End If

            If Not (Utilities.CheckMinus(ttt)) Or Not IsNumeric(ttt) Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'presentation
                Exit Sub
            End If

            ' Only columns 2 to 5 get the range 0 to 99999; any other column keeps 0 to 0.
            Select Case col_num
                Case 2 To 5
                    v_max = 99999
                    v_min = 0
            End Select

            If Utilities.CheckMinMaxValue(ttt, v_min, v_max) Then
                ' A weight on a row without a date is accepted only when curr_date holds a date,
                ' and that date then fills the date cell, e.g. entering 120 in a "-   -" row shows
                ' curr_date in column 1.
                If dg_table.Item(row_num, 1) = "-   -" AndAlso curr_date = Nothing Then
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'presentation
                    Exit Sub
                End If
                dg_table(row_num, col_num, -1) = ttt  'presentation
                help_array(row_num, col_num) = ttt
                If dg_table.Item(row_num, 1) = "-   -" Then
                    dg_table(row_num, 1, -1) = String.Format(date_format, curr_date) 'presentation
                End If
            Else
                Utilities.ShowMinMaxMsg(Language("PB_Message5"), v_min, v_max)
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'presentation
            End If
            ' Runs after an accepted value or an out-of-range message, but not after the early
            ' exits above.
            UpdateDownGrid()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateActiveFeedBin()
        m_objDtForDownGrid.Rows(0)(0) = ""
        m_objDtForDownGrid.Rows(0)(1) = Language("PP_Update_Feed")

        ' Row 1 exists only when no silo device is connected, so each write to it is guarded by
        ' this same check.
        If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.BIN_VALUE) Then
            m_objDtForDownGrid.Rows(1)(0) = ""
            m_objDtForDownGrid.Rows(1)(1) = Language("PP_Active")
            For index = 2 To m_objDtForDownGrid.Columns.Count - 1
                m_objDtForDownGrid.Rows(1)(index) = ""
            Next
        End If

        ' When no silo has been selected, an ActiveFeedBin of NONE marks every silo column with V.
        ' Otherwise only the column whose index equals the ActiveFeedBin value is marked, e.g. a
        ' value of 3 marks column 3.
        If Not m_boolSiloSelected Then ' First Feed - any feed in the FarmTable
            If m_objActiveFeedBin.ActiveFeedBin = ActiveFeedBin.NONE Then
                For index = 2 To m_objDtForDownGrid.Columns.Count - 1
                    If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.BIN_VALUE) Then
                        m_objDtForDownGrid.Rows(1)(index) = "V"
                    End If
                Next
            Else
                If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.BIN_VALUE) Then
                    m_objDtForDownGrid.Rows(1)(CInt(m_objActiveFeedBin.ActiveFeedBin)) = "V"
                End If
            End If
        End If

        ' Resetting row 0 to 0 lets the next UpdateDownGrid see any nonzero inventory as a change
        ' and push it.
        For index = 2 To m_objDtForDownGrid.Columns.Count - 1
            m_objDtForDownGrid.Rows(0)(index) = 0
        Next

    End Sub

    Public Overridable Sub UpdateDownGrid(Optional UpdateGrid As Boolean = True)
        Dim Value_Changed As Boolean = False
        Dim grid_properties As New GridProperties

        ' Silo column c mirrors m_snlArrayFeedInventory(c-2); only cells that differ are written
        ' and flagged.
        For index3 = 2 To m_objDtForDownGrid.Columns.Count - 1
            If m_objDtForDownGrid.Rows(0)(index3) <> m_snlArrayFeedInventory(index3 - 2) Then
                m_objDtForDownGrid.Rows(0)(index3) = m_snlArrayFeedInventory(index3 - 2)
                Value_Changed = True
            End If
        Next

        grid_properties.Data = m_objDtForDownGrid

        ' The callback fires only when UpdateGrid is True and some value changed, so repeated
        ' calls with unchanged inventory do nothing.
        If UpdateGrid Then
            If Value_Changed Then
                m_objUpdateLowerGridMethod(grid_properties)
            End If
        End If
    End Sub

End Class
