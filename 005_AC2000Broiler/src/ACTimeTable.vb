' ACTimeTable holds a controller clock value, stored as a Single for table version 1 and as an
' Int16 otherwise. Each CopyData passes the value through conv_buf and refreshes its formatted
' text. ManagementTimeAndGrowthDay holds no values of its own. It finds an ACTimeTable and an
' ACGrowthDay among the related objects in InitializeTable, shows their values as two grid rows,
' writes edits back into them and transmits both in turn. InitializeTable must therefore run
' before any other member, because every other member dereferences those two objects.
Imports DalnoMex
Imports SolnoLio
Public Class ACTimeTable : Inherits cEmptyTable
    Dim m_sngTimer As Single
    Dim m_IntTimer As Int16
    Dim m_strTime As String
    ''' <summary>
    ''' Refreshed only inside CopyData, so assigning Time leaves this text stale until the next
    ''' copy.
    ''' </summary>
    ReadOnly Property FotmatedTime As String
        Get
            Return m_strTime
        End Get
    End Property
    ''' <summary>
    ''' Setting Time picks the field by version; the untyped value is narrowed to Single or Int16 on
    ''' assignment.
    ''' </summary>
    WriteOnly Property Time
        Set(ByVal value)
            If (Table_Version = 1) Then
                m_sngTimer = value 'input of set!! must check version here 
            Else
                m_IntTimer = value
            End If
        End Set
    End Property
    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementTime
        enable_send_to = True

    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Every version other than 1 takes the Int16 path.
        If Table_Version = 1 Then CopyDataVer1(data_direction) Else CopyDataVer2(data_direction)
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_sngTimer, data_direction)
        m_strTime = Utilities.FromNumToTime(m_sngTimer)

    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_IntTimer, data_direction)
        m_strTime = Utilities.FromNumToTime(m_IntTimer)
    End Sub
End Class
Public Class ManagementTimeAndGrowthDay : Inherits cEmptyTable
    Dim m_objGrowthDayTable As ACGrowthDay
    Dim m_objTimeTable As ACTimeTable
    Dim m_strTime As String

    Public Sub New()
        enable_send_to = True
    End Sub
    ReadOnly Property Time As String
        Get
            Return m_objTimeTable.FotmatedTime
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Objects are matched by exact runtime type name, so a subclass would not match. If a type
        ' appears more than once, the last one listed wins. The list must contain an ACTimeTable,
        ' because the next step reads its language collection.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType().Name
                Case "ACGrowthDay"
                    m_objGrowthDayTable = _RelatedObjects(i)

                Case "ACTimeTable"

                    m_objTimeTable = _RelatedObjects(i)

            End Select
        Next
        Language = m_objTimeTable.LangCollection
    End Sub
    ''' <summary>
    ''' Returns True without reading anything; the data shown comes from the two related tables.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean

        Return True

    End Function
    ''' <summary>
    ''' Growth day is sent first, then time. The time is sent even if growth day failed. Any failure
    ''' messages are joined and logged once, and a failure of either send makes the result False.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        Dim RetVal As Boolean
        Dim ErrStr As String = ""
        m_objGrowthDayTable.CopyData(0)
        RetVal = m_objGrowthDayTable.TransmitData(Primery, offset)
        If RetVal = False Then
            ErrStr = "Failed to transmit Growth day"
        End If
        m_objTimeTable.CopyData(0)
        If m_objTimeTable.TransmitData(Primery) = False Then
            ErrStr &= " Failed to transmit time table"
            RetVal = False
        End If
        If RetVal = False Then
            Utilities.WriteErrorToFile(Me.GetType.Name, "TransmitData", 0, 0, ErrStr, 0, False, "", False)
        End If
        Return RetVal
    End Function
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2")).ToString
        dg_display.CellFormat(0, 1) = "{0:0}"

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2_Timer_Row0")
        dg_table(0, 1) = m_objTimeTable.FotmatedTime
        dg_table(1, 0) = Language("Ac2_GrowthDay_Row0")
        dg_table(1, 1) = m_objGrowthDayTable.GrowthDay

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' The grid text is turned back into a number, which the Time setter then stores in the
        ' version-specific field.
        m_objTimeTable.Time = Utilities.FromTimeToNum(CStr(dg_table(0, 1)))

        m_objGrowthDayTable.GrowthDay = CUShort(dg_table(1, 1))

    End Sub

    ''' <summary>
    ''' Only the growth day is exposed as a variable; the time is not.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

        VariablesList.Add(m_objGrowthDayTable.GrowthDay)

    End Sub

End Class
