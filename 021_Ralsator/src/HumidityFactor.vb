' Holds two humidity correction factors, one for an inner and one for an outer sensor, stored as
' tenths in Int16 values, and shows them beside live readings from a related HumidityReading
' object. InitializeTable finds that object and sets up the two rows, and CopyData moves the raw
' factors to and from the conversion buffer. ConvertDataFromStructureToDataTable divides by ten
' for display, ValueValidation checks each edit and shifts the shown humidity by the change, and
' UpdateStruct multiplies back by ten. From table version 2, sensors marked as absent show
' placeholder text and are not written back.
Imports DalnoMex
Imports SolnoLio

Public Class HumidityFactor
	Inherits cPlatinumTable
    ''' <summary>
    ''' Factors are kept as tenths, so a stored 15 is shown as 1.5.
    ''' </summary>
    Protected m_arrayIntHumidityFactor As Int16()
    ''' <summary>
    ''' Indexed by sensor position to get the reading shown in column 1; it stays Nothing unless a
    ''' related object of that type is passed in.
    ''' </summary>
    Protected m_objHumidityRead As HumidityReading
    Protected m_listSensorText As New List(Of String)
    Private Const FACTOR_COLUMN As Byte = 2

    Sub New()
        MyBase.New()
        m_intTableCommandID = 16
        _ShowColumnsHeader = True
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matches by runtime type name, and when several objects match, the last one is kept.
        Dim Count As Integer = CType(_RelatedObjects, List(Of Object)).Count - 1
        For Index As Integer = 0 To Count
            Select Case CType(_RelatedObjects, List(Of Object))(Index).GetType().Name
                Case "HumidityReading"
                    m_objHumidityRead = CType(_RelatedObjects, List(Of Object))(Index)
            End Select
        Next
        ' Bound 1 gives two factors, one for each label added below, so the row count and the
        ' array length agree.
        ReDim m_arrayIntHumidityFactor(1)
        m_listSensorText.AddRange({Language("PP_In"), Language("PP_Out")})
    End Sub

#Region "****************************** Copy Data *******************************"
    'This section handles the copy data functions from the Conversion buffer to a table structure and back.
    '****************************************************************************
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As New Integer
        Dim StartIndex As Integer = 1
        ' Two Int16 values in row order, starting at buffer position 1.
        For index = 0 To m_arrayIntHumidityFactor.Length - 1
            Utilities.ElementConverterA(conv_buf, m_arrayIntHumidityFactor(index), data_direction, StartIndex)
        Next
	End Sub
#End Region

#Region "************************* Prepare grid for display *********************"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = False
        Dim col_num As New Integer
        For col_num = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
        Next
        'Setting header text
        dg_display.TheDataGrid.Columns(Column_Tags.Column0).HeaderText = Language("PP_Sensor")
        dg_display.TheDataGrid.Columns(Column_Tags.Column1).HeaderText = Language("PP_Humidity")
        dg_display.TheDataGrid.Columns(COLUMN_TAGS.COLUMN2).HeaderText = Language("PP_Factor")
        dg_display.ColumnFormat(Column_Tags.Column1) = "{0:0.0}"
        dg_display.ColumnFormat(Column_Tags.Column2) = "{0:0.0}"
		dg_display.TheDataGrid.Columns(Column_Tags.Column0).ReadOnly = True
		dg_display.TheDataGrid.Columns(Column_Tags.Column1).ReadOnly = True
        ' Only the factor column accepts edits; the humidity column changes only through
        ' ValueValidation.
        dg_display.TheDataGrid.Columns(Column_Tags.Column2).ReadOnly = False

        ' Version 1 has no sensor status; from version 2 the factor cell of an absent sensor is
        ' greyed.
        If Table_Version() > 1 Then
            For index As Integer = 0 To m_arrayIntHumidityFactor.Length - 1
                If m_arrayEnumHumiditySensorsStatus(index) = EXIST_STATUS.NOT_EXIST Then
                    dg_display.TheDataGrid.Rows(index).Cells(Column_Tags.Column2).Style.BackColor = Color.LightGray
                End If
            Next
        End If
        Return True
    End Function
#End Region

#Region "***************************** DataGridControl Settings ************************************"

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        ' The row count follows the label list, which holds two entries after InitializeTable.
        m_intTableTotalRows = m_listSensorText.Count
    End Sub
#End Region

#Region "**************************** Conversion Methods *******************************************"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Index As Integer
        For Index = 0 To m_arrayIntHumidityFactor.Length - 1
            dg_table.AddData(m_listSensorText(Index), Index, Column_Tags.Column0)
        Next
        For Index = 0 To m_arrayIntHumidityFactor.Length - 1
            If Table_Version() = 1 Then
                dg_table.AddData(m_objHumidityRead(Index), Index, Column_Tags.Column1)
                ' The stored tenths become the shown factor; for example, -7 shows as -0.7.
                dg_table.AddData(m_arrayIntHumidityFactor(Index) / 10.0, Index, Column_Tags.COLUMN2)
            Else
                If m_arrayEnumHumiditySensorsStatus(Index) = EXIST_STATUS.Exist Then
                    dg_table.AddData(m_objHumidityRead(Index), Index, Column_Tags.Column1)
                    dg_table.AddData(m_arrayIntHumidityFactor(Index) / 10.0, Index, Column_Tags.COLUMN2)
                Else
                    ' Absent sensors get text instead of numbers, and UpdateStruct later skips
                    ' that text because it isn't numeric.
                    dg_table(Index, Column_Tags.Column1) = Language("PP_na")
                    dg_table(Index, Column_Tags.COLUMN2) = "- - -"
                End If
            End If
        Next
        ' Records the shown values so ValueValidation can revert an edit and measure the change
        ' from the previous factor.
        UpdateHelpArray(dg_table)
    End Sub
#End Region

#Region "**************************** Update Structure*************************"
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim Index As Integer
        For Index = 0 To m_arrayIntHumidityFactor.Length - 1
            ' A non-numeric cell leaves the stored factor unchanged.
            If IsNumeric(dg_table(Index, Column_Tags.COLUMN2)) Then
                ' Val parses with a period separator, and CShort rounds to nearest with ties to
                ' even: 1.5 becomes 15, while 1.25 gives 12.5, which is stored as 12.
                m_arrayIntHumidityFactor(Index) = CShort(Val(dg_table(Index, Column_Tags.COLUMN2)) * 10)
            End If
        Next
    End Sub
#End Region

#Region "**************************** Value Validation*************************"
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim MinValue = 0
        Dim MaxValue = 0
        Dim value_to_check = dg_table(row_num, col_num)
        ' Only the factor column is checked; edits in other columns pass through untouched.
        If col_num <> Column_Tags.COLUMN2 Then Exit Sub
        If Not (Utilities.CheckMinus(value_to_check) And IsNumeric(value_to_check)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The accepted range is −25 to 25.
            MaxValue = 25
            MinValue = -25
            If Utilities.CheckMinMaxValue(value_to_check, MinValue, MaxValue) Then
                ' The humidity cell next to the factor moves by the difference between the new and
                ' the previous factor: with humidity 60.0, an old factor of 1.0 and a new one of
                ' 3.0, the shown humidity becomes 62.0. help_array then holds 3.0, so the next
                ' edit is measured from that value.
                dg_table(row_num, col_num - 1) = Val(dg_table(row_num, col_num - 1)) + (Val(value_to_check) - help_array(row_num, col_num))
                help_array(row_num, col_num) = value_to_check
            Else
                Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxValue)
                ' An out-of-range value shows the min/max message and is reverted.
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
        End If
    End Sub
#End Region
End Class
