Imports DalnoMex.Language.LangResources
Imports DalnoMex
Imports Standard.Enumerations
Imports System.Windows.Forms
Imports SolnoLio
Imports System.ComponentModel

''' <summary>
''' Curve of values by the day of growth
''' </summary>
''' <remarks></remarks>
Public Class Curve
    Inherits Solnolio.cAC2000Table

    Protected _BirdSex As BirdSex
    ''' <summary>
    ''' Sixteen elements, indexes 0 to 15, one per grid row. After a read they hold units; after
    ''' UpdateStruct they hold thousandths, which is the form the write path sends unscaled.
    ''' </summary>
    Protected _Curve(15) As Single

    Default Public Property CurveValue(index As Integer) As Single
        Get
            Return _Curve(index)
        End Get
        Set(value As Single)
            _Curve(index) = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only table version 1 has a layout here; for any other version the buffer and the curve
        ' are left as they are.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Copy the data into structure.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' Buffer position handed to ElementConverter. It starts at 1 and is not reset inside the
        ' loop.
        Dim j As Integer = 1
        Dim val As Short
        Dim i As Integer

        ' The buffer is allocated only once. ReDim with the data size gives size + 1 elements.
        If conv_buf Is Nothing Then
            ReDim conv_buf(m_intTotalTableDataSize)
        End If
        For i = 0 To _Curve.Length - 1
            If data_direction = DataDirection.write_to_byte_array Then    'convert to integer
                ' CShort rounds to a whole number and throws OverflowException outside -32768 to
                ' 32767, so _Curve must already hold thousandths here.
                val = CShort(_Curve(i))
            End If
            ElementConverter(conv_buf, val, data_direction, j, IsBigEndian)
            If data_direction = DataDirection.read_from_array Then   ' convert from integer
                ' The controller holds thousandths, so 1234 is read back as 1.234.
                _Curve(i) = val / 1000
            End If
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Left False, so this base grid reports not ready. MaleFemaleCurve supplies the actual
        ' layout.
        Dim _ok As Boolean

        Return _ok
    End Function

    ''' <summary>
    ''' Sets the total columns and rows for the specific grid in the class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, _
                                       Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_limit As Object = 0
        Dim max_limit As Object = 0
        Dim entered_value As Object = dg_table.Item(row_num, col_num, -1)

        Try
            ' Or evaluates both checks. Any exception they raise is caught below and handled the
            ' same way, by restoring the last accepted value.
            If CheckMinus(entered_value) = False Or IsNumeric(entered_value) = False Then
                dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub

        End Try

        ' Only columns 1 and 2 get a range; any other column keeps 0 to 0. The limit 32.766
        ' becomes 32766 after scaling to thousandths, which still fits in a Short.
        Select Case col_num
            Case 1 To 2
                min_limit = 0.0
                max_limit = 32.766
        End Select

        If CheckMinMaxValue(entered_value, min_limit, max_limit) = False Then
            ShowMinMaxMsg(Language("Ac2_Msg0"), min_limit, max_limit)
            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            ' The accepted value becomes the fallback for the next rejected entry.
            help_array(row_num, col_num) = entered_value
        End If
    End Sub

    Public Overloads Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' Sends conv_buf as it stands, so CopyData must have filled it before this call.
        Return TransmitData(conv_buf, Primery, m_intTableCommandID, Table_Version, m_intTotalTableDataSize, offset, 2)
    End Function

End Class
''' <summary>
''' Curve Male
''' </summary>
''' <remarks></remarks>
Public Class CurveMale
    Inherits Curve

    Public Sub New()
        _BirdSex = BirdSex.Male
        m_intTableCommandID = AC2000_Broiler.Tablesi.CurveMale
        m_strTableName = "Male Female Curve"
    End Sub
End Class
''' <summary>
''' Curve Female
''' </summary>
''' <remarks></remarks>
Public Class CurveFemale
    Inherits Curve

    Public Sub New()
        _BirdSex = BirdSex.Female
        m_intTableCommandID = AC2000_Broiler.Tablesi.CurveFemale
        m_strTableName = "Male Female Curve"
    End Sub

End Class
''' <summary>
''' Curve between male and female
''' </summary>
''' <remarks></remarks>
Public Class MaleFemaleCurve
    Inherits CurveFemale

    ''' <summary>
    ''' Female values live in the inherited _Curve. Male values live in this separate CurveMale,
    ''' taken from the related objects.
    ''' </summary>
    Private m_objCurveMale As CurveMale

    Public Sub New()
        m_strTableName = "Male Female Curve"
    End Sub

    ''' <summary>
    ''' Initial the table.
    ''' </summary>
    ''' <param name="TablePreferncesSet">Table Preferences </param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            ' Matched by class name string, so renaming CurveMale breaks the link. If none is
            ' supplied, the field stays Nothing and every later use of it throws.
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "CurveMale"
                    m_objCurveMale = _RelatedObjects.Item(i)
            End Select
        Next
    End Sub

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
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ' Three decimals match the thousandths scaling used on send and receive.
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(2) = "{0:0.000}"

        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("Day")
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("Female")
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language("Male")

        Return True

    End Function

    ''' <summary>
    ''' Sets the total columns and rows for the specific grid in the class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        ' Must not exceed the 16 elements of _Curve, since each row indexes it directly.
        m_intTableTotalRows = 16
    End Sub

    ''' <summary>
    ''' Converts the data from the class to another class in order to display it in the grid. for example 
    ''' class can hold date as mm/yyyy while the other class hold date as two separate string and represent
    ''' it as mm/yyyy but as two integer values.
    ''' </summary>
    ''' <param name="dg_table">Structure which will hold the data to display.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("BreederCurve" & i)
            dg_table(i, 1) = String.Format("{0:0.000}", _Curve(i))
            dg_table(i, 2) = String.Format("{0:0.000}", m_objCurveMale(i))
        Next
        ' Records the shown values as the fallbacks that ValueValidation restores on a rejected
        ' entry.
        Me.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Update the class with data from the table
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                                       Optional ByRef AbortTransmit As Boolean = False)

        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Numeric text is read in the current culture; other text falls back to Val. Values are
            ' scaled to thousandths, so 1.234 becomes 1234 for the next CopyData write.
            _Curve(i) = ParseCell(dg_table(i, 1)) * 1000
            m_objCurveMale(i) = ParseCell(dg_table(i, 2)) * 1000
        Next

    End Sub

    Private Shared Function ParseCell(ByVal cell As Object) As Double
        If IsNumeric(cell) Then Return CDbl(cell)
        Return Val(cell)
    End Function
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
        Dim _ok As Boolean = MyBase.TransmitData(Primery, offset)
        ' The male table is packed into its own buffer here because its TransmitData sends that
        ' buffer, not this one.
        Me.m_objCurveMale.CopyData(DataDirection.write_to_byte_array)
        ' The female table is sent first. The returned result is True only when both sends
        ' succeed.
        _ok = m_objCurveMale.TransmitData(Primery, offset) AndAlso _ok
        Return _ok
    End Function

End Class
