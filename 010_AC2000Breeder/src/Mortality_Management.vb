Imports DalnoMex.Language.LangResources
Imports DalnoMex
Imports Standard.Enumerations
Imports System.Windows.Forms
Imports SolnoLio

''' <summary>
''' Grid of female and male daily mortality. Totals are read from history tables and sent through
''' two single-value update tables.
''' </summary>
Public Class MortalityManagement
    Inherits NewHistoryMortality

    Protected m_intMortality As Short
    Protected m_intCulled As Short
    Private m_objMaleMortalityUpdate As MaleMortalityUpdate
    Private m_objFemaleMortalityUpdate As FemaleMortalityUpdate
    Private m_objMaleMortality As MaleMortalityHistory
#Region "Initialization"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Initial the table.
    ''' </summary>
    ''' <param name="TablePreferncesSet">Table Preferences </param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Related objects are matched by class name. MaleMortalityHistory must be among them,
        ' because it is used right after the loop.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "MaleMortalityHistory"
                    m_objMaleMortality = _RelatedObjects.Item(i)
                Case "MaleMortalityUpdate"
                    m_objMaleMortalityUpdate = _RelatedObjects.Item(i)
                Case "FemaleMortalityUpdate"
                    m_objFemaleMortalityUpdate = _RelatedObjects.Item(i)

            End Select
        Next

        ' Example: a record size of 10 and growth day 5 give index 50 for the male history and 40
        ' for this table, one record earlier.
        m_intCurrentPCIndex = m_intRecordSize * m_intGrowthDay
        m_objMaleMortality.PCTableIndex = m_intCurrentPCIndex
        m_intCurrentPCIndex -= m_intRecordSize
    End Sub
#End Region
#Region "Display Table"


    ''' <summary>
    ''' Prepare the grid for diplay date.
    ''' </summary>
    ''' <param name="dg_display">A structure which holds the DataGrid object and additional data.</param>
    ''' <returns>The readiness of DataGrid to display data.</returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("Ac2_Config_Col2").ToString

        Return True
    End Function

    ''' <summary>
    ''' Sets the total columns and rows for the specific grid in the class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' Converts the data from the class to another class in order to display it in the grid. for example 
    ''' class can hold date as mm/yyyy while the other class hold date as two separate string and represent
    ''' it as mm/yyyy but as two integer values.
    ''' </summary>
    ''' <param name="dg_table">Structure which will hold the data to display.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' Rows 0 and 2 are entry rows that start at 0. Rows 1 and 3 show the accumulated daily
        ' totals for the current growth day.
        dg_table(0, 0) = Language("Female_Mortality")
        dg_table(0, 1) = 0
        dg_table(1, 0) = Language("Daily_Female")  '"Daily Female:"
        dg_table(1, 1) = Me(m_intGrowthDay).DatAccumulate

        dg_table(2, 0) = Language("Male_Mortality")
        dg_table(2, 1) = 0
        dg_table(3, 0) = Language("Daily_Male") '"Daily Male:"
        dg_table(3, 1) = Me.m_objMaleMortality(m_intGrowthDay).DatAccumulate


        Me.UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Update the class with data from the table
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                                       Optional ByRef AbortTransmit As Boolean = False)

        ' Only the totals in rows 1 and 3 are sent; rows 0 and 2 only feed them. The cells are
        ' converted to Short, so they must stay within 32767.
        Me.m_objFemaleMortalityUpdate.DataToUpdate = dg_table(1, 1)

        Me.m_objMaleMortalityUpdate.DataToUpdate = dg_table(3, 1)

    End Sub

    ''' <summary>
    ''' Validate the value which the user enter, show error message and set old value if wrong.
    ''' </summary>
    ''' <param name="row_num">The current number of row</param>
    ''' <param name="col_num">The current number of column</param>
    ''' <param name="dg_table">A structure which holds the DataGrid object and additional data.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_limit As Object = 0 'AC2000 Enhancement
        Dim max_limit As Object = 0 'AC2000 Enhancement
        Dim entered_value As Object = dg_table.Item(row_num, col_num, -1)
        If CheckMinus(entered_value) = False Or IsNumeric(entered_value) = False Then
            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Rows 1 and 3 can be edited directly here and are only range-checked.
        Select Case row_num
            Case 1, 3
                min_limit = 0
                max_limit = 9999
                If CheckMinMaxValue(entered_value, min_limit, max_limit) = False Then
                    ShowMinMaxMsg(Language("Ac2_Msg0"), min_limit, max_limit)
                    dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = entered_value
                End If
            Case 0, 2
                min_limit = 0
                max_limit = 9999
                If CheckMinMaxValue(entered_value, min_limit, max_limit) = False Then
                    ShowMinMaxMsg(Language("Ac2_Msg0"), min_limit, max_limit)

                    dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = entered_value
                    ' The base is the last value accepted for the total row, held in help_array,
                    ' and this branch does not update it. Example: a total of 12 and an entry of 3
                    ' show 15. The sum is at most 19998, which fits in a Short.
                    dg_table.Item(row_num + 1, col_num, -1) = Val(help_array(row_num + 1, col_num)) + Val(entered_value)
                End If
        End Select

    End Sub
#End Region

    ''' <summary>
    ''' Fill a buffer with values from given structure, and send them to controller.
    ''' </summary>
    ''' <param name="Primery"></param>
    ''' <param name="offset">
    ''' </param>
    ''' <returns>True - The transfer went well, False - The transfer went bad.</returns>
    ''' <remarks></remarks>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean

        Dim _ok As Boolean = False

        Me.m_objMaleMortalityUpdate.CopyData(DataDirection.write_to_byte_array)
        Me.m_objFemaleMortalityUpdate.CopyData(DataDirection.write_to_byte_array)

        ' Primery and offset are ignored. Both tables go to m_intControllerID at offset 0, male
        ' first.
        _ok = Me.m_objMaleMortalityUpdate.TransmitData(m_intControllerID, 0)

        ' And does not short-circuit, so the female value is sent even if the male send failed.
        ' The result is True only when both succeed.
        _ok = _ok And Me.m_objFemaleMortalityUpdate.TransmitData(m_intControllerID, 0)

        Return _ok
    End Function
End Class

Public Class FemaleMortalityUpdate
    Inherits BirdsDataUpdate

    Public Sub New()
        ' &H42 is 66, one below the male update's 67.
        m_intTableCommandID = &H42
    End Sub
End Class

Public Class MaleMortalityUpdate
    Inherits BirdsDataUpdate

    Public Sub New()
        m_intTableCommandID = 67
    End Sub
End Class

''' <summary>
''' Table whose whole payload is a single Short, DataToUpdate, used to push one value to the
''' controller.
''' </summary>
Public Class BirdsDataUpdate
    Inherits SolnoLio.cAC2000Table
    Public Sub New()     
        DataToUpdate = 0
        ' Off by default: reads from the buffer are skipped and DataToUpdate keeps its value.
        ' Writes are always packed.
        CanRead = False
    End Sub
#Region "Properties"
    Public Property DataToUpdate As Short

    ''' <summary>
    ''' Holds if the current data is valid for update of the controllers control. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>if hold false it prevents user from entering data and reading the database.
    ''' This variable is useful for derived tables.</remarks>
    Public Property CanRead As Boolean
#End Region
#Region "Copy data"
    ''' <summary>
    ''' Copy data from class to array for transmit or from array to class for receive
    ''' </summary>
    ''' <param name="data_direction">The direction in which the data will move</param>
    ''' <remarks>For normal action you should override this function to perform the copy for the related class table.</remarks>

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If data_direction = DalnoMex.DataDirection.read_from_array And CanRead = False Then
            Exit Sub
        End If

        ' The value sits at position 1 of conv_buf.
        Utilities.ElementConverter(conv_buf, DataToUpdate, data_direction, 1, IsBigEndian)

    End Sub
#End Region
    ''' <summary>
    ''' Fill a buffer with values from given structure, and send them to controller.
    ''' </summary>
    ''' <param name="Primery"></param>
    ''' <param name="offset">
    ''' </param>
    ''' <returns>True - The transfer went well, False - The transfer went bad.</returns>
    ''' <remarks></remarks>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' The offset argument is ignored; the send always starts at offset 0.
        Return MyBase.TransmitData(Primery, 0)
    End Function


End Class

''' <summary>
''' Same grid as MortalityManagement, but the totals come from the update tables instead of history,
''' and the total rows are read-only.
''' </summary>
Public Class NewMortalityManagement
    Inherits SolnoLio.cAC2000Table

    Protected m_intMortality As Short
    Protected m_intCulled As Short
    Private m_objMaleMortalityUpdate As MaleMortalityUpdate
    Private m_objFemaleMortalityUpdate As FemaleMortalityUpdate
#Region "Initialization"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Initial the table.
    ''' </summary>
    ''' <param name="TablePreferncesSet">Table Preferences </param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "MaleMortalityUpdate"
                    m_objMaleMortalityUpdate = _RelatedObjects.Item(i)
                Case "FemaleMortalityUpdate"
                    m_objFemaleMortalityUpdate = _RelatedObjects.Item(i)

            End Select
        Next
        ' Both update tables must be among the related objects. Reading into them is enabled here,
        ' unlike the default.
        m_objMaleMortalityUpdate.CanRead = True
        m_objFemaleMortalityUpdate.CanRead = True
        ' The language collection is taken from the male update table.
        Language = m_objMaleMortalityUpdate.LangCollection
    End Sub
#End Region
    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean
        ' No controller read takes place. It reports success so the grid shows the values already
        ' held in the update tables.
        Return True
    End Function

#Region "Display Table"


    ''' <summary>
    ''' Prepare the grid for diplay date.
    ''' </summary>
    ''' <param name="dg_display">A structure which holds the DataGrid object and additional data.</param>
    ''' <returns>The readiness of DataGrid to display data.</returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True


        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter


        ' Totals change only through entries in rows 0 and 2.
        dg_display.TheDataGrid.Rows.Item(1).ReadOnly = True
        dg_display.TheDataGrid.Rows.Item(3).ReadOnly = True
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("Ac2_Config_Col2").ToString

        Return True

    End Function

    ''' <summary>
    ''' Sets the total columns and rows for the specific grid in the class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' Converts the data from the class to another class in order to display it in the grid. for example 
    ''' class can hold date as mm/yyyy while the other class hold date as two separate string and represent
    ''' it as mm/yyyy but as two integer values.
    ''' </summary>
    ''' <param name="dg_table">Structure which will hold the data to display.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = Language("Female_Mortality")
        dg_table(0, 1) = 0

        dg_table(1, 0) = Language("Daily_Female")  '"Daily Female:"
        dg_table(1, 1) = m_objFemaleMortalityUpdate.DataToUpdate
        dg_table(2, 0) = Language("Male_Mortality")
        dg_table(2, 1) = 0
        dg_table(3, 0) = Language("Daily_Male") '"Daily Male:"
        dg_table(3, 1) = m_objMaleMortalityUpdate.DataToUpdate


        Me.UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Update the class with data from the table
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                                       Optional ByRef AbortTransmit As Boolean = False)

        Me.m_objFemaleMortalityUpdate.DataToUpdate = dg_table(1, 1)
        Me.m_objMaleMortalityUpdate.DataToUpdate = dg_table(3, 1)

    End Sub

    ''' <summary>
    ''' Validate the value which the user enter, show error message and set old value if wrong.
    ''' </summary>
    ''' <param name="row_num">The current number of row</param>
    ''' <param name="col_num">The current number of column</param>
    ''' <param name="dg_table">A structure which holds the DataGrid object and additional data.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_limit As Object = 0 'AC2000 Enhancement
        Dim max_limit As Object = 0 'AC2000 Enhancement
        Dim entered_value As Object = dg_table.Item(row_num, col_num, -1)
        Dim prev_value As Short = 0
        If CheckMinus(entered_value) = False Or IsNumeric(entered_value) = False Then
            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The row below is read before the row is checked. This relies on validation running only
        ' for the editable rows 0 and 2, because row 3 has no row below it.
        prev_value = CShort(Val(help_array(row_num + 1, col_num)))
        Select Case row_num
            Case 0, 2
                min_limit = 0
                max_limit = 9999
                If CheckMinMaxValue(entered_value, min_limit, max_limit) = False Then
                    ShowMinMaxMsg(Language("Ac2_Msg0"), min_limit, max_limit)

                    dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = entered_value
                    ' As in MortalityManagement, the base is the total row's value held in
                    ' help_array. Example: 12 plus an entry of 3 gives 15. prev_value
                    ' is a Short, so the total must stay within 32767.
                    prev_value += entered_value
                    dg_table.Item(row_num + 1, col_num, -1) = prev_value
                End If
        End Select

    End Sub
#End Region

    ''' <summary>
    ''' Fill a buffer with values from given structure, and send them to controller.
    ''' </summary>
    ''' <param name="Primery"></param>
    ''' <param name="offset">
    ''' </param>
    ''' <returns>True - The transfer went well, False - The transfer went bad.</returns>
    ''' <remarks></remarks>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean

        Dim _ok As Boolean = False

        Me.m_objMaleMortalityUpdate.CopyData(DataDirection.write_to_byte_array)
        Me.m_objFemaleMortalityUpdate.CopyData(DataDirection.write_to_byte_array)

        ' Same order and rules as MortalityManagement: male first, both at offset 0, and the
        ' female is sent even if the male send fails.
        _ok = Me.m_objMaleMortalityUpdate.TransmitData(m_intControllerID, 0)

        _ok = _ok And Me.m_objFemaleMortalityUpdate.TransmitData(m_intControllerID, 0)

        Return _ok
    End Function


End Class
