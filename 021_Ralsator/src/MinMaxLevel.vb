' Reads the control mode record and then acts as one of two related tables. ReadData picks
' MinMaxLevelDay or MinMaxLevelByTime from the mode, drops the other from the related tables and
' stores the chosen one. Every sizing, display, copy, validation and transmit member then forwards
' to that table. ReadData must therefore succeed before any other member is used, because until
' then no active table is set.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Minimum/maximum ventilation level, command 43 as ControlMode: it reads the control mode to
''' learn how the levels are set (by day, by time or by day with a soft minimum) and then shows
''' and sends the table of that mode, MinMaxLevelDay or MinMaxLevelByTime, handed in as related
''' tables.
''' </summary>
Public Class MinMaxLevel
    Inherits ControlMode

    ''' <summary>
    ''' Held as Object, so the forwarded calls are late-bound and resolved by name on MinMaxLevelDay
    ''' or MinMaxLevelByTime.
    ''' </summary>
    Private m_objActiveMinMaxLevelObject As Object

    Public Sub New()
        m_intTableCommandID = 43
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides ReadOnly Property TableTotalRows() As Integer
        Get
            Return m_objActiveMinMaxLevelObject.TableTotalRows
        End Get
    End Property

    Public Overrides ReadOnly Property TableTotalColumns() As Integer
        Get
            Return m_objActiveMinMaxLevelObject.TableTotalColumns
        End Get
    End Property

    Public Overrides ReadOnly Property ColumnsToDisplay As Integer
        Get
            Return m_objActiveMinMaxLevelObject.ColumnsToDisplay
        End Get
    End Property

    Public Overrides ReadOnly Property ShowColumnsHeader As Boolean
        Get
            Return m_objActiveMinMaxLevelObject.ShowColumnsHeader
        End Get
    End Property

    ''' <summary>
    ''' Reads the control mode, drops the related table the mode does not use and makes the other
    ''' one the active table.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        If Not MyBase.ReadData(Primary, offset) Then Return False
        ' MyBase.CopyData, not the override, fills the mode fields from the buffer. The override
        ' would forward to the active table, which is only chosen below.
        MyBase.CopyData(DataDirection.FromBufferToTable)

        ' Only CM_ByTime uses the table by time. Every other mode, the soft minimum included, uses
        ' the table by day.
        If MinMaxLevel = modConsts.LevelControl.CM_ByTime Then
            RemoveUnUsedRelatedTables("MinMaxLevelDay")
        Else
            RemoveUnUsedRelatedTables("MinMaxLevelByTime")
            If MinMaxLevel = modConsts.LevelControl.CM_SoftMin Then
                m_strTableCaption = Language("PP_Soft") & " " & m_strTableCaption
            End If
        End If

        ' The related table is matched by its type name. Only MinMaxLevelDay is told the mode, and
        ' the mode decides whether it shows the soft minimum column.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType().Name
                Case "MinMaxLevelDay"
                    m_objActiveMinMaxLevelObject = _RelatedObjects(i)
                    m_objActiveMinMaxLevelObject.LevelControl = MinMaxLevel
                Case "MinMaxLevelByTime"
                    m_objActiveMinMaxLevelObject = _RelatedObjects(i)
            End Select
        Next
        m_strTableName = m_objActiveMinMaxLevelObject.TableName
        Return True
    End Function

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' Only the active table is sent from here; the mode record read in ReadData is not sent
        ' back by this override.
        Return m_objActiveMinMaxLevelObject.TransmitData(Primery, offset)
    End Function

    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As datagridTable)
        m_objActiveMinMaxLevelObject.AddRowsAndColumnsToDatatable(dg_table)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        m_objActiveMinMaxLevelObject.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return m_objActiveMinMaxLevelObject.PrepareGridForDisplay(dg_display)
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_objActiveMinMaxLevelObject.SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        m_objActiveMinMaxLevelObject.ConvertDataFromStructureToDataTable(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_objActiveMinMaxLevelObject.UpdateStruct(dg_table, dg_display)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        m_objActiveMinMaxLevelObject.ValueValidation(row_num, col_num, dg_table)
    End Sub

End Class
