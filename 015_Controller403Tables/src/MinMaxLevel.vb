Imports DalnoMex
''' <summary>
''' Class which represents all tables in the Min Max Level Screen
''' </summary>
Public Class MinMaxLevel
    Inherits ControlMode
    ''' <summary>
    ''' Late-bound: holds whichever related table ReadData picked for the current mode. It stays
    ''' Nothing until a ReadData succeeds, and every member below that delegates to it fails before
    ''' then.
    ''' </summary>
    Private m_objActiveMinMaxLevelObject As Object 'The specific active control mode object
    ''' <summary>
    ''' Ctor
    ''' </summary>
    Public Sub New()
        'Initialize parameters required for this class
        m_intTableCommandID = 43
        ' The ShowColumnsHeader property below reports the active table's value, not this field.
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Gets number Of total rows (table elements, without the header).
    ''' </summary>
    Public Overrides ReadOnly Property TableTotalRows() As Integer
        Get
            Return m_objActiveMinMaxLevelObject.TableTotalRows()
        End Get
    End Property
    ''' <summary>
    ''' Gets number Of total columns (table elements, without the header).
    ''' </summary>
    Public Overrides ReadOnly Property TableTotalColumns() As Integer
        Get
            Return m_objActiveMinMaxLevelObject.TableTotalColumns
        End Get
    End Property
    ''' <summary>
    ''' Gets the number of columns in which to display the table cells
    ''' Example: In the classic EOL system the tables width were 2 columns*12 rows
    '''          In the RTG999 system the table width is 1 column*24 rows
    ''' </summary>
    Public Overrides ReadOnly Property ColumnsToDisplay As Integer
        Get
            Return m_objActiveMinMaxLevelObject.ColumnsToDisplay
        End Get
    End Property
    ''' <summary>
    ''' Reports the active table's setting, so the header follows the current control mode.
    ''' </summary>
    Public Overrides ReadOnly Property ShowColumnsHeader As Boolean
        Get
            Return m_objActiveMinMaxLevelObject.ShowColumnsHeader
        End Get
    End Property
    ''' <summary>
    ''' Loads the current table with all the required   definitions and initializations
    ''' </summary>
    ''' <param name="TablePreferncesSet">the object sent by the table controller</param>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        If MyBase.ReadData(Primary, offset) Then
            ' Calls the base copy, because this class's CopyData override delegates to the active
            ' table, which is not chosen yet on the first read.
            MyBase.CopyData(DataDirection.GUI_To_DB)

            ' By day, by day with curve and soft minimum all keep the day table and differ only in
            ' caption. By weight replaces the caption entirely.
            Select Case Me.MinMaxLevel
                Case modConsts.LevelControl.CM_ByDay
                    RemoveUnUsedRelatedTables({"MinMaxLevelByTime", "MinMaxLevelWeight"})
                Case modConsts.LevelControl.CM_ByTime
                    RemoveUnUsedRelatedTables({"MinMaxLevelDay", "MinMaxLevelWeight"})
                Case modConsts.LevelControl.CM_ByDayCurve
                    RemoveUnUsedRelatedTables({"MinMaxLevelByTime", "MinMaxLevelWeight"})
                    m_strTableCaption += " " & Language("PP_WithCurve")
                Case modConsts.LevelControl.CM_ByWeight
                    RemoveUnUsedRelatedTables({"MinMaxLevelDay", "MinMaxLevelByTime"})
                    m_strTableCaption = Language("MinMaxLevelByWeightCaption")
                Case modConsts.LevelControl.CM_SoftMin
                    RemoveUnUsedRelatedTables({"MinMaxLevelByTime", "MinMaxLevelWeight"})
                    m_strTableCaption = Language("PP_Soft") & " " & m_strTableCaption
            End Select

            ' Expects the removals to leave one of the three table types. If more remain, the last
            ' one in the list wins. If none is found, the previous active table is kept.
            For intIndex As Integer = 0 To _RelatedObjects.Count - 1
                Select Case _RelatedObjects(intIndex).GetType().Name
                    Case "MinMaxLevelDay"
                        m_objActiveMinMaxLevelObject = _RelatedObjects(intIndex)
                        ' Only the day and weight tables receive the level control value. The
                        ' by-time table does not.
                        m_objActiveMinMaxLevelObject.LevelControl = Me.MinMaxLevel
                    Case "MinMaxLevelByTime"
                        m_objActiveMinMaxLevelObject = _RelatedObjects(intIndex)
                    Case "MinMaxLevelWeight"
                        m_objActiveMinMaxLevelObject = _RelatedObjects(intIndex)
                        m_objActiveMinMaxLevelObject.LevelControl = Me.MinMaxLevel
                End Select
            Next

            ' The table name follows the active table, so it changes with the control mode.
            m_strTableName = m_objActiveMinMaxLevelObject.TableName
            Return True
        Else
            ' On a failed read, the active table and caption keep their previous values.
            Return False
        End If
    End Function
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        Return m_objActiveMinMaxLevelObject.TransmitData(Primery, offset)
    End Function
    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As datagridTable)
        dg_table.AddColumns(m_objActiveMinMaxLevelObject.TableTotalColumns)
        dg_table.AddRows(m_objActiveMinMaxLevelObject.TableTotalRows)
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        m_objActiveMinMaxLevelObject.CopyData(data_direction)
    End Sub
    ''' <summary>
    ''' prepare the grid display properties for the display of current dataGrid
    ''' </summary>
    ''' <param name="dg_display">UI controles data structure</param>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return m_objActiveMinMaxLevelObject.PrepareGridForDisplay(dg_display)
    End Function
    ''' <summary>
    ''' Sets the actual number of rows And columns that this table contais
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_objActiveMinMaxLevelObject.SetRowsAndColsNum()
    End Sub
    ''' <summary>
    ''' Converts the Structure to the datagridTable
    ''' </summary>
    ''' <param name="dg_table">The table to be updated</param>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        m_objActiveMinMaxLevelObject.ConvertDataFromStructureToDataTable(dg_table)

    End Sub
    ''' <summary>
    ''' Sends the table unique symbols whcih are not
    '''  part of the generic calc. tables
    ''' </summary>
    ''' <param name="dg_table">Table data structure</param>
    ''' <param name="dg_display">Grid display data structure</param>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' AbortTransmit is passed on, so the active table can ask for the transmit to be aborted.
        m_objActiveMinMaxLevelObject.UpdateStruct(dg_table, dg_display, AbortTransmit)


    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        m_objActiveMinMaxLevelObject.ValueValidation(row_num, col_num, dg_table)


    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Return m_objActiveMinMaxLevelObject.LoadChart(dg_table, file_path, form_title)

    End Function
End Class
