' Shows and edits the initial female and male bird counts on a three-column grid, and derives the
' current counts by subtracting accumulated sums from them. PoultryCount is the grid table.
' InitializeTable binds an InitiatePoultry object that holds the initial counts, plus a
' MaleMortalityHistory whose SumData is subtracted from the male count; the table's own inherited
' SumData is subtracted from the female count. Edits in the Initial column are validated,
' UpdateStruct then copies them into InitiatePoultry, and TransmitData packs and sends that object
' instead of this table.
Imports System.Windows.Forms
Imports AC2000_Broiler
Imports DalnoMex
Imports SolnoLio

Public Class PoultryCount

    Inherits NewHistoryMortality

    Private m_objInitiatePoultry As InitiatePoultry

    ''' <summary>
    ''' Whatever value is assigned, the base index is set to 0.
    ''' </summary>
    Public Overrides Property PCTableIndex() As Long

        Get
            Return MyBase.PCTableIndex
        End Get
        Set(ByVal value As Long)
            MyBase.PCTableIndex = 0
        End Set

    End Property

    Public Sub New()

        ' The four caption keys name the fields of InitiatePoultry, while the displayed grid has
        ' only three columns.
        m_listStrColumnsCaptionsKeys = New List(Of String)(New String() {"Initial Female", _
                                                                         "Current Female", _
                                                                         "Initial Male", _
                                                                         "Current Male"})

        m_intNofRecordsInBlockSizeInBytes = 4
        m_intCurrentPCIndex = 0
        m_intStartColumnIndexForConvertDataForUpload = 1
        m_intStartRowIndexForConvertDataForUpload = 0
        m_boolConvertDataForUpload = True

    End Sub

#Region "General Table Functions"

    ''' <summary>
    ''' Related objects are matched by exact runtime type name. The two fields filled here stay
    ''' Nothing if no match is found, and ConvertDataFromStructureToDataTable, ValueValidationVer1
    ''' and TransmitData all dereference them, so this must run first with both objects supplied.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To _RelatedObjects.Count - 1

            Select Case _RelatedObjects(i).GetType.Name
                Case "InitiatePoultry"
                    m_objInitiatePoultry = _RelatedObjects(i)
                Case "MaleMortalityHistory"
                    m_ObjRelaytedData = _RelatedObjects(i)
            End Select

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Every column is locked first, then only the Initial column is unlocked, so users cannot
        ' type into the name or current-count columns.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).ReadOnly = True
        Next

        dg_display.TheDataGrid.Columns(1).ReadOnly = False

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Bird"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Initial"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("Total"))

        Return True

    End Function

#End Region

#Region "Table Specific Functions"

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 3
        m_intTableTotalRows = 2

    End Sub

    ''' <summary>
    ''' Row 0 is female and row 1 is male. For example, an initial count of 5000 with a SumData of
    ''' 120 shows 4880 in column 2.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = Language("Female")
        dg_table(0, 1) = m_objInitiatePoultry.InitFemalePoultry
        dg_table(0, 2) = m_objInitiatePoultry.InitFemalePoultry - SumData

        dg_table(1, 0) = Language("Male")
        dg_table(1, 1) = m_objInitiatePoultry.InitMalePoultry
        dg_table(1, 2) = m_objInitiatePoultry.InitMalePoultry - m_ObjRelaytedData.SumData

        ' The snapshot kept here is what ValueValidationVer1 restores when an entry is rejected.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Only table version 1 is handled; for any other version nothing is copied.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        ' CInt throws if the cell holds text that is not numeric or is out of Integer range;
        ' validation normally keeps the cell within 0 to 99999.
        m_objInitiatePoultry.InitFemalePoultry = CInt(dg_table(0, 1))
        m_objInitiatePoultry.InitMalePoultry = CInt(dg_table(1, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub

    Public Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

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

        ' Both rows share the 0 to 99999 range and differ only in which SumData is subtracted when
        ' the current count is recomputed.
        Select Case row_num
            Case 0
                MinValue = 0
                MaxValue = 99999
                ' check that the value is in right range
                If Not (DalnoMex.Utilities.CheckMinMaxValue(value, MinValue, MaxValue)) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language("Ac2_Msg0")), MinValue, MaxValue)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                'now Validation has passed updating value in main array and calculating totaL

                help_array(row_num, col_num) = value

                ' For example, entering 6000 with a SumData of 150 sets the female current count
                ' to 5850 at once, before UpdateStruct runs.
                dg_table(row_num, 2) = Val(value) - SumData

            Case 1
                MinValue = 0
                MaxValue = 99999
                ' check that the value is in right range
                If Not (DalnoMex.Utilities.CheckMinMaxValue(value, MinValue, MaxValue)) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language("Ac2_Msg0")), MinValue, MaxValue)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
                help_array(row_num, col_num) = value

                ' Males subtract the related MaleMortalityHistory sum rather than this table's
                ' own.
                dg_table(row_num, 2) = Val(value) - m_ObjRelaytedData.SumData

        End Select

    End Sub

    ''' <summary>
    ''' The InitiatePoultry data is packed into its buffer and sent with offset 0, whatever offset
    ''' is passed in.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean

        m_objInitiatePoultry.CopyData(DataDirection.DataIn)
        Return m_objInitiatePoultry.TransmitData(Primery, 0)

    End Function

#End Region

End Class

''' <summary>
''' Carries the two initial counts and lays them out in the transmit buffer for its own command ID.
''' </summary>
Public Class InitiatePoultry

	Inherits cEmptyTable

    Private m_InitiateMalePoultry As Integer
    Private m_InitiateFemalePoultry As Integer

    Public Sub New()

        m_intTableCommandID = Tablesi.InitiatePoultry

    End Sub

    Public Property InitMalePoultry() As Integer

        Get
            Return m_InitiateMalePoultry
        End Get
        Set(ByVal Value As Integer)
            m_InitiateMalePoultry = Value
        End Set

    End Property
    Public Property InitFemalePoultry() As Integer

        Get
            Return m_InitiateFemalePoultry
        End Get
        Set(ByVal Value As Integer)
            m_InitiateFemalePoultry = Value
        End Set

    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Female goes at buffer position 1 and male at position 5; the two positions are four
        ' apart, the size of an Integer. Byte order follows IsBigEndian, and PoultryCount calls
        ' this with DataIn just before each transmit.
        Utilities.ElementConverter(conv_buf, m_InitiateFemalePoultry, data_direction, 1, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_InitiateMalePoultry, data_direction, 5, IsBigEndian)

    End Sub

End Class
