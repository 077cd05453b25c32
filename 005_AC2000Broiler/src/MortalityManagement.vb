Imports SolnoLio
Imports DalnoMex

''' <summary>
''' Edits the female curve inherited from CurveFemale and the male curve of a related CurveMale side
''' by side, one row per day.
''' </summary>
Public Class MaleFemaleCurve
    Inherits CurveFemale
    ''' <summary>
    ''' Taken from the related objects in InitializeTable. It stays Nothing unless one of them has
    ''' the runtime type name CurveMale.
    ''' </summary>
    Dim m_objCurveMale As CurveMale

    Public Sub New()
        MyBase.New()

        m_strTableName = "Male Female Curve"
    End Sub

    ''' <summary>
    ''' Initialize any member object in the table
    ''' </summary>
    ''' <param name="TablePreferncesSet">Object defining the table to be initialized (force cast to DefineTable) - ID for example </param>
    ''' <param name="RelatedObjects"></param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matching is on GetType.Name, so only an object whose type is named exactly CurveMale is
        ' picked up, and a later match replaces an earlier one.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "CurveMale"
                    m_objCurveMale = CType(_RelatedObjects(i), CurveMale)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Update and format the Datagridview
    ''' </summary>
    ''' <param name="dg_display">The display grid</param>
    ''' <remarks>Optional to be overridden</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ' Cells show three decimals. UpdateStruct scales the cell values by 1000 when writing them
        ' back.
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(2) = "{0:0.000}"


        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Female")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("Male")

        Return True
    End Function

    ''' <summary>
    ''' Set the total counts of Rows and Cols
    ''' </summary>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        ' The table has a fixed 16 rows, so m_strListDays and both curves must hold at least 16
        ' entries or the loops below go out of range.
        m_intTableTotalRows = 16
    End Sub

    ''' <summary>
    ''' Convert the data from the structure to the table
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = m_strListDays(i)
            dg_table(i, 1) = String.Format("{0:0.000}", _Curve(i))
            dg_table(i, 2) = String.Format("{0:0.000}", m_objCurveMale(i))
        Next

        ' Update the help array will all the cell's information
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Update the data structure from the updated table in the DataGridView
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Numeric text is read in the current culture, as the grid shows it; other text falls
            ' back to Val, which gives 0 for text that does not start with a number: "1.250"
            ' becomes 1250.
            _Curve(i) = CType(ParseCell(dg_table(i, 1)) * 1000, Single)
            m_objCurveMale(i) = CType(ParseCell(dg_table(i, 2)) * 1000, Single)
        Next
    End Sub

    Private Shared Function ParseCell(ByVal cell As Object) As Double
        If IsNumeric(cell) Then Return CDbl(cell)
        Return Val(cell)
    End Function

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        Dim ret As Boolean

        ' Female values go first through the base class, then the male curve is sent with the same
        ' Primery and offset. The value returned is True only when both sends succeed.
        ret = MyBase.TransmitData(Primery, offset)

        ' Fills the male buffer from its structure before sending, so the values written by
        ' UpdateStruct are the ones sent.
        m_objCurveMale.CopyData(DataDirection.StructToArray)
        ret = m_objCurveMale.TransmitData(Primery, offset) And ret

        Return ret
    End Function

End Class

''' <summary>
''' Mortality entry table with four rows: added mortality (row 0), day total mortality (row 1),
''' added culled (row 2) and day total culled (row 3).
''' </summary>
Public Class NewManagementMortality
    Inherits NewHistoryMortality

    ''' <summary>
    ''' These hold the day totals (entry plus accumulated), not just the entry. They are set in
    ''' UpdateStruct and sent by TransmitData.
    ''' </summary>
    Protected m_intMortality As Short
    Protected m_intCulled As Short
    Dim m_objMortalityUpdate As NewMortalityUpdate

    ''' <summary>
    ''' Initialize any member object in the table
    ''' </summary>
    ''' <param name="TablePreferncesSet">Object defining the table to be initialized (force cast to DefineTable) - ID for example </param>
    ''' <param name="RelatedObjects"></param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "NewMortalityUpdate"
                    m_objMortalityUpdate = CType(_RelatedObjects(i), NewMortalityUpdate)
            End Select
        Next

        ' Points at the current growth day's record, with days counted from 1: a record size of 8
        ' on day 5 gives 32. Outside Type1 it only moves past day 1, otherwise the base value
        ' stays.
        If (m_enumTableVersion = TableVersion.Type1) Then
            m_intCurrentPCIndex = m_intRecordSize * (m_intGrowthDay - 1)
        ElseIf (m_intGrowthDay > 1) Then
            m_intCurrentPCIndex = m_intRecordSize * (m_intGrowthDay - 1)
        End If

    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' The totals go into the update record. The offset argument is not used, and the record is
        ' always sent at offset 0.
        m_objMortalityUpdate.AddMortality = m_intMortality
        m_objMortalityUpdate.AddedCulled = m_intCulled
        m_objMortalityUpdate.CopyData(DataDirection.StructToArray)
        Return m_objMortalityUpdate.TransmitData(Primery, 0)
    End Function

    ''' <summary>
    ''' Update and format the Datagridview
    ''' </summary>
    ''' <param name="dg_display">The display grid</param>
    ''' <remarks>Optional to be overridden</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        ' Column 0 holds only the row captions.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Ac2_Config_Col2").ToString

        Return True
    End Function

    ''' <summary>
    ''' Set the total counts of Rows and Cols
    ''' </summary>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2  ' <<<<<<<<<<<<<<<<<<<<<<<<<<<ALWAYS  Add 1
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' Convert the data from the structure to the table
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2_Mort_Row0")
        ' The entry rows start at 0 on every load, so each entry adds on top of what is already
        ' accumulated for the day.
        dg_table(0, 1) = 0
        dg_table(1, 0) = Language("Ac2_Mort_Row1")
        dg_table(1, 1) = m_intAccumulateForDay(MortalityTypes.Mortality)
        dg_table(2, 0) = Language("Ac2_Mort_Row2")
        dg_table(2, 1) = 0
        dg_table(3, 0) = Language("Ac2_Mort_Row3")
        dg_table(3, 1) = m_intAccumulateForDay(MortalityTypes.Culled)

        ' Update the help array will all the cell's information
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Update the data structure from the updated table in the DataGridView
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' CType to Short rounds to the nearest whole number and throws OverflowException when the
        ' sum passes 32767. Entries are capped at 9999 by ValueValidation.
        m_intMortality = CType(Val(dg_table(0, 1)) + m_intAccumulateForDay(MortalityTypes.Mortality), Short)
        m_intCulled = CType(Val(dg_table(2, 1)) + m_intAccumulateForDay(MortalityTypes.Culled), Short)
    End Sub

    ''' <summary>
    ''' Validate the new value the a user is trying to insert
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val = 0, max_val = 0, data
        Dim type As MortalityTypes = MortalityTypes.Mortality

        ' Make sure user insered valid values (minus, numeric , etc..)
        data = dg_table(row_num, col_num)
        ' Negative or non-numeric input puts back the last accepted value kept in help_array.
        If (Utilities.CheckMinus(data) = False) Or (IsNumeric(data) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Row 2 is the culled entry, so its total below must use the culled accumulation rather
        ' than mortality.
        If row_num = 2 Then
            type = MortalityTypes.Culled
        End If

        Select Case (row_num)
            Case 0, 2 ' Manual and P.C. Culled
                min_val = 0
                max_val = 9999

                If (Utilities.CheckMinMaxValue(data, min_val, max_val) = False) Then
                    Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                help_array(row_num, col_num) = data
                ' Keeps the total row in step with the entry: with 12 already accumulated and 5
                ' entered, the row below shows 17.
                dg_table(row_num + 1, col_num) = m_intAccumulateForDay(type) + Val(dg_table(row_num, col_num))

            Case Else
                ' For the total rows min_val and max_val both stay 0, so the check is against 0 to
                ' 0.
                If (Utilities.CheckMinMaxValue(data, min_val, max_val) = False) Then
                    Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = data
                End If

        End Select
    End Sub

End Class

''' <summary>
''' Same rows, rules and sending as NewManagementMortality, built on NewVerHistoryMortality instead.
''' </summary>
Public Class NewManagementMortalityVer13
    Inherits NewVerHistoryMortality

    ''' <summary>
    ''' Day totals (entry plus accumulated), as in NewManagementMortality.
    ''' </summary>
    Protected m_intMortality As Short
    Protected m_intCulled As Short
    Dim m_objMortalityUpdate As NewMortalityUpdate

    ''' <summary>
    ''' Initialize any member object in the table
    ''' </summary>
    ''' <param name="TablePreferncesSet">Object defining the table to be initialized (force cast to DefineTable) - ID for example </param>
    ''' <param name="RelatedObjects"></param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "NewMortalityUpdate"
                    m_objMortalityUpdate = CType(_RelatedObjects(i), NewMortalityUpdate)
            End Select
        Next

        ' Same growth-day indexing as NewManagementMortality: record size times (day - 1). Outside
        ' Type1 it only moves past day 1.
        If (m_enumTableVersion = TableVersion.Type1) Then
            m_intCurrentPCIndex = m_intRecordSize * (m_intGrowthDay - 1)
        ElseIf (m_intGrowthDay > 1) Then
            m_intCurrentPCIndex = m_intRecordSize * (m_intGrowthDay - 1)
        End If

    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' The offset argument is not used, and the update record is always sent at offset 0.
        m_objMortalityUpdate.AddMortality = m_intMortality
        m_objMortalityUpdate.AddedCulled = m_intCulled
        m_objMortalityUpdate.CopyData(DataDirection.StructToArray)
        Return m_objMortalityUpdate.TransmitData(Primery, 0)
    End Function

    ''' <summary>
    ''' Update and format the Datagridview
    ''' </summary>
    ''' <param name="dg_display">The display grid</param>
    ''' <remarks>Optional to be overridden</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Ac2_Config_Col2").ToString

        Return True
    End Function

    ''' <summary>
    ''' Set the total counts of Rows and Cols
    ''' </summary>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2  ' <<<<<<<<<<<<<<<<<<<<<<<<<<<ALWAYS  Add 1
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' Convert the data from the structure to the table
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2_Mort_Row0")
        dg_table(0, 1) = 0
        dg_table(1, 0) = Language("Ac2_Mort_Row1")
        dg_table(1, 1) = m_intAccumulateForDay(MortalityTypes.Mortality)
        dg_table(2, 0) = Language("Ac2_Mort_Row2")
        dg_table(2, 1) = 0
        dg_table(3, 0) = Language("Ac2_Mort_Row3")
        dg_table(3, 1) = m_intAccumulateForDay(MortalityTypes.Culled)

        ' Update the help array will all the cell's information
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Update the data structure from the updated table in the DataGridView
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The Short conversion rounds, and throws OverflowException when the sum passes 32767.
        m_intMortality = CType(Val(dg_table(0, 1)) + m_intAccumulateForDay(MortalityTypes.Mortality), Short)
        m_intCulled = CType(Val(dg_table(2, 1)) + m_intAccumulateForDay(MortalityTypes.Culled), Short)
    End Sub

    ''' <summary>
    ''' Validate the new value the a user is trying to insert
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val = 0, max_val = 0, data
        Dim type As MortalityTypes = MortalityTypes.Mortality

        ' Make sure user insered valid values (minus, numeric , etc..)
        data = dg_table(row_num, col_num)
        If (Utilities.CheckMinus(data) = False) Or (IsNumeric(data) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Row 2 is the culled entry, so its total uses the culled accumulation.
        If row_num = 2 Then
            type = MortalityTypes.Culled
        End If

        Select Case (row_num)
            Case 0, 2 ' Manual and P.C. Culled
                min_val = 0
                max_val = 9999

                If (Utilities.CheckMinMaxValue(data, min_val, max_val) = False) Then
                    Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                help_array(row_num, col_num) = data
                ' Total row = accumulated for the day + entry: 12 + 5 shows 17.
                dg_table(row_num + 1, col_num) = m_intAccumulateForDay(type) + Val(dg_table(row_num, col_num))

            Case Else
                ' Total rows are checked against 0 to 0, since min_val and max_val stay 0.
                If (Utilities.CheckMinMaxValue(data, min_val, max_val) = False) Then
                    Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = data
                End If

        End Select
    End Sub

End Class

''' <summary>
''' Two rows. The initial chick count is edited by the user and sent. The updated count is derived
''' from it and only shown.
''' </summary>
Public Class PoultryCount
    Inherits NewHistoryMortality

    Dim m_dtTemp As DataTable
    ''' <summary>
    ''' Returns a copy of the snapshot taken in ConvertDataFromStructureToDataTable, so that method
    ''' must run first. Values set here are ignored.
    ''' </summary>
    Public Overrides Property TableDB As DataTable
        Get
            Return m_dtTemp.Copy
        End Get
        Set(value As DataTable)

        End Set
    End Property

    Public Sub New()
        MyBase.New()
        m_listStrColumnsCaptionsKeys = New List(Of String) From {"Initial Chicks", "Updated Count"}
        m_intNofRecordsInBlockSizeInBytes = 4
        m_intCurrentPCIndex = 0
        m_intStartColumnIndexForConvertDataForUpload = 1
        m_intStartRowIndexForConvertDataForUpload = 0
        m_boolConvertDataForUpload = True ' the copy to FO will be from structure The databaset is irellevant 
    End Sub

    ''' <summary>
    ''' Update and format the Datagridview
    ''' </summary>
    ''' <param name="dg_display">The display grid</param>
    ''' <remarks>Optional to be overridden</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' DataGridView.Item takes column then row, so this locks the derived updated count at
        ' column 1, row 1.
        dg_display.TheDataGrid.Item(1, 1).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Ac2_Config_Col2").ToString

        Return True
    End Function

    ''' <summary>
    ''' Set the total counts of Rows and Cols
    ''' </summary>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2  ' <<<<<<<<<<<<<<<<<<<<<<<<<<<ALWAYS  Add 1
        m_intTableTotalRows = 2
    End Sub

    ''' <summary>
    ''' Convert the data from the structure to the table
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2_Port_Row0")
        dg_table(0, 1) = m_objInitiatePoultry.InitPoultry
        dg_table(1, 0) = Language("Ac2_Port_Row1")
        ' Updated count = initial count - m_intMortalitySum: 20000 chicks with 350 gives 19650.
        dg_table(1, 1) = m_objInitiatePoultry.InitPoultry - m_intMortalitySum
        ' The snapshot is taken after both rows are filled, so TableDB returns the derived count
        ' too.
        m_dtTemp = dg_table.GetDataTable.Copy
        ' Update the help array will all the cell's information
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Update the data structure from the updated table in the DataGridView
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Only the initial count goes back to the structure. Row 1 is derived and never stored.
        m_objInitiatePoultry.InitPoultry = dg_table(0, 1)
    End Sub

    ''' <summary>
    ''' Validate the new value the a user is trying to insert
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val = 0, max_val = 0, data As Object, new_val As Int32 ' vars for min/max values and the current data
        ' Make sure user insered valid values (minus, numeric , etc..)
        data = dg_table(row_num, col_num)
        If (Utilities.CheckMinus(data) = False) Or (IsNumeric(data) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case (row_num)
            ' The initial count is allowed from 0 to 99999. Other rows keep the range 0 to 0.
            Case 0
                min_val = 0
                max_val = 99999
            Case Else
        End Select

        If (Utilities.CheckMinMaxValue(data, min_val, max_val) = False) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num) 'Restore the old value
            ' Both cells are restored together, so the derived count matches the restored initial
            ' count.
            dg_table(row_num + 1, col_num) = help_array(row_num + 1, col_num) 'Restore the old value
            Exit Sub
        End If
        ' After an edit the derived row is recomputed from m_intAccumulateForDay(2): 20000 entered
        ' with 350 there shows 19650.
        new_val = CType((data - m_intAccumulateForDay(2)), Int32)
        dg_table(row_num + 1, col_num) = new_val
        ' Both rows are stored as accepted values, so a later rejected edit restores a matching
        ' pair.
        help_array(row_num + 1, col_num) = new_val
        help_array(row_num, col_num) = data
    End Sub

    ''' <summary>
    ''' Sends only the initial count. The offset argument is not used, and the record always goes at
    ''' offset 0.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean

        m_objInitiatePoultry.CopyData(DataDirection.StructToArray)
        Return m_objInitiatePoultry.TransmitData(Primery, 0)

    End Function

End Class

''' <summary>
''' Same two rows and rules as PoultryCount, built on NewVerHistoryMortality instead.
''' </summary>
Public Class PoultryCountVer13
    Inherits NewVerHistoryMortality

    Dim m_dtTemp As DataTable
    ''' <summary>
    ''' Copy of the snapshot from ConvertDataFromStructureToDataTable, which must run first. Sets
    ''' are ignored.
    ''' </summary>
    Public Overrides Property TableDB As DataTable
        Get
            Return m_dtTemp.Copy
        End Get
        Set(value As DataTable)

        End Set
    End Property

    Public Sub New()
        MyBase.New()
        m_listStrColumnsCaptionsKeys = New List(Of String) From {"Initial Chicks", "Updated Count"}
        m_intNofRecordsInBlockSizeInBytes = 4
        m_intCurrentPCIndex = 0
        m_intStartColumnIndexForConvertDataForUpload = 1
        m_intStartRowIndexForConvertDataForUpload = 0
        m_boolConvertDataForUpload = True ' the copy to FO will be from structure The databaset is irellevant 
    End Sub

    ''' <summary>
    ''' Update and format the Datagridview
    ''' </summary>
    ''' <param name="dg_display">The display grid</param>
    ''' <remarks>Optional to be overridden</remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Column 1, row 1: the derived updated count is read-only.
        dg_display.TheDataGrid.Item(1, 1).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Ac2_Config_Col2").ToString

        Return True
    End Function

    ''' <summary>
    ''' Set the total counts of Rows and Cols
    ''' </summary>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2  ' <<<<<<<<<<<<<<<<<<<<<<<<<<<ALWAYS  Add 1
        m_intTableTotalRows = 2
    End Sub

    ''' <summary>
    ''' Convert the data from the structure to the table
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2_Port_Row0")
        dg_table(0, 1) = m_objInitiatePoultry.InitPoultry
        dg_table(1, 0) = Language("Ac2_Port_Row1")
        ' Updated count = initial count - m_intMortalitySum, as in 20000 - 350 = 19650.
        dg_table(1, 1) = m_objInitiatePoultry.InitPoultry - m_intMortalitySum
        m_dtTemp = dg_table.GetDataTable.Copy
        ' Update the help array will all the cell's information
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Update the data structure from the updated table in the DataGridView
    ''' </summary>
    ''' <param name="dg_table">The updating grid</param>
    ''' <remarks>MUST be overridden</remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Only the initial count is stored. The updated count is derived.
        m_objInitiatePoultry.InitPoultry = dg_table(0, 1)
    End Sub

    ''' <summary>
    ''' Validate the new value the a user is trying to insert
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val = 0, max_val = 0, data As Object, new_val As Int32 ' vars for min/max values and the current data
        ' Make sure user insered valid values (minus, numeric , etc..)
        data = dg_table(row_num, col_num)
        If (Utilities.CheckMinus(data) = False) Or (IsNumeric(data) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case (row_num)
            Case 0
                min_val = 0
                max_val = 99999
            Case Else
        End Select

        ' A rejected value restores both the initial count and the derived count.
        If (Utilities.CheckMinMaxValue(data, min_val, max_val) = False) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num) 'Restore the old value
            dg_table(row_num + 1, col_num) = help_array(row_num + 1, col_num) 'Restore the old value
            Exit Sub
        End If
        ' The derived row uses m_intAccumulateForDay(2): 20000 entered with 350 there shows 19650.
        new_val = CType((data - m_intAccumulateForDay(2)), Int32)
        dg_table(row_num + 1, col_num) = new_val
        help_array(row_num + 1, col_num) = new_val
        help_array(row_num, col_num) = data
    End Sub

    ''' <summary>
    ''' Sends only the initial count, always at offset 0.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean

        m_objInitiatePoultry.CopyData(DataDirection.StructToArray)
        Return m_objInitiatePoultry.TransmitData(Primery, 0)

    End Function

End Class
