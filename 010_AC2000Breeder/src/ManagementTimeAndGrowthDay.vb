' Edits the controller clock, growth day and day of cycle as one three-row grid, with each value
' held and sent by its own related table. DayCycle wraps the single day-of-cycle byte for its
' command ID. ManagementTimeAndGrowthDay has no data of its own: InitializeTable binds
' ACGrowthDay, ACTimeTable and DayCycle, the grid reads them and UpdateStruct writes them back,
' and TransmitData sends the three tables in a fixed order.
Imports System.Windows.Forms
Imports AC2000_Broiler
Imports DalnoMex
Imports SolnoLio

Public Class DayCycle

    Inherits cAC2000Table

    Protected m_intDayOfCycle As Byte

    Public Property Day_Of_Cycle As Byte
        Get
            Return m_intDayOfCycle
        End Get
        Set(value As Byte)
            m_intDayOfCycle = value
        End Set
    End Property

    Public Sub New()

        ' The byte is packed at buffer position 1 under this command ID.
        m_intTableCommandID = &H4C

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Utilities.ElementConverter(conv_buf, m_intDayOfCycle, data_direction, 1, IsBigEndian)

    End Sub

End Class
Public Class ManagementTimeAndGrowthDay

    Inherits cAC2000Table

    Private m_objGrowthDayTable As ACGrowthDay
    Private m_objTimeTable As ACTimeTable
    Private m_objDayCycle As DayCycle
    Private m_objFeedCycle As FeedCycle

    Public Sub New()

        enable_send_to = True

    End Sub

    ''' <summary>
    ''' This works only after InitializeTable has bound the time table.
    ''' </summary>
    Public ReadOnly Property Time() As String

        Get
            Return m_objTimeTable.FotmatedTime
        End Get

    End Property

#Region "General Table Functions"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2"))

        ' These cells are formatted with no decimal places.
        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(0, 2) = "{0:0}"

        Return True

    End Function

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To _RelatedObjects.Count - 1

            Select Case _RelatedObjects(i).GetType.Name
                Case "ACGrowthDay"
                    m_objGrowthDayTable = _RelatedObjects(i)
                Case "ACTimeTable"
                    m_objTimeTable = _RelatedObjects(i)
                Case "DayCycle"
                    m_objDayCycle = _RelatedObjects(i)
                Case "FeedCycle"
                    m_objFeedCycle = _RelatedObjects(i)

            End Select

        Next i

        ' The labels use the time table's language collection, so ACTimeTable is required among
        ' the related objects even though the loop does not check for it.
        Language = m_objTimeTable.LangCollection

    End Sub


    ''' <summary>
    ''' Nothing is read here; the displayed values come from the related tables, and this always
    ''' reports success.
    ''' </summary>
    Public Overrides Function ReadData(Primary As Byte, offset As UInt16) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' The order is growth day, then time, then day of cycle. Each one is packed and sent even
    ''' after an earlier failure. Only the growth day uses the passed offset; the other two use 0.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean

        Dim RVal As Boolean
        Dim err_msg As String = ""

        ' Growth day
        m_objGrowthDayTable.CopyData(DataDirection.DataIn)
        RVal = m_objGrowthDayTable.TransmitData(Primery, offset)

        If Not RVal Then err_msg = "Failed to transmit Growth day"

        'Time table
        m_objTimeTable.CopyData(DataDirection.DataIn)
        RVal = m_objTimeTable.TransmitData(Primery, 0)

        ' Messages are appended, so if only the time table fails the log text is " Failed to
        ' transmit time table" with a leading space.
        If Not RVal Then err_msg = err_msg & " Failed to transmit time table"

        ' day cycle
        m_objDayCycle.CopyData(DataDirection.DataIn)
        RVal = m_objDayCycle.TransmitData(Primery, 0)

        If Not RVal Then err_msg = err_msg & " Failed to transmit  Day Cycle table"

        ' The log is written and False returned when any of the transmits above fails.
        If err_msg <> "" Then DalnoMex.Utilities.WriteErrorToFile("ManagementTimeAndGrowth", "TransmitData", 0, 0, err_msg, 0)

        Return err_msg = ""

    End Function

#End Region

#Region "Table Specific Functions"

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = Language("Ac2_Timer_Row0")
        dg_table(0, 1) = m_objTimeTable.FotmatedTime

        dg_table(1, 0) = Language("Ac2_GrowthDay_Row0")
        dg_table(1, 1) = m_objGrowthDayTable.GrowthDay

        dg_table(2, 0) = Language("Ac2_Day_Of_Cycle")
        dg_table(2, 1) = m_objDayCycle.Day_Of_Cycle

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' The text is converted to the time table's numeric form by FromTimeToNum.
        m_objTimeTable.Time = Utilities.FromTimeToNum(CStr(dg_table(0, 1)))
        ' CUShort throws on negative or non-numeric text, and the conversion to Int16 then throws
        ' for values above 32767.
        m_objGrowthDayTable.GrowthDay = CType(CUShort(dg_table(1, 1)), Int16)
        ' CByte limits the day of cycle to 0 through 255 and throws outside that range.
        m_objDayCycle.Day_Of_Cycle = CByte(dg_table(2, 1))
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

        ' This exposes the current growth day to whatever code collects the shared variables list.
        VariablesList.Add(m_objGrowthDayTable.GrowthDay)

    End Sub

#End Region

End Class
