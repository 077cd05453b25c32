''' <summary>
''' Presents one min/max level table by holding one related table object and forwarding the size,
''' grid, transfer, validation and chart members to it through late binding. InitializeTable picks
''' that object from the related objects by runtime type name. ReadData, once the base read
''' succeeds, reads the control mode from MinMaxLevel, names the two table types that do not fit
''' that mode, and pushes the mode into every remaining related object. The forwarding members rely
''' on InitializeTable or ReadData having set the active object first.
''' </summary>
Public Class MinMaxLevel
    Inherits ControlMode
    ''' <summary>
    ''' Declared without a type, so it is Object and every member call on it is resolved at run
    ''' time.
    ''' </summary>
    Dim _ActiveMinMaxLevelObject
    Sub New()

        Me.m_intTableCommandID = 39 'min max level

        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub
    Public Overrides ReadOnly Property TableTotalRows As Integer
        Get
            Return _ActiveMinMaxLevelObject.TableTotalRows
        End Get
    End Property



    Public Overrides ReadOnly Property TableTotalColumns As Integer
        Get
            Return _ActiveMinMaxLevelObject.TableTotalColumns
        End Get
    End Property

    Public Overrides ReadOnly Property ColumnsToDisplay As Integer
        Get
            Return _ActiveMinMaxLevelObject.ColumnsToDisplay
        End Get
    End Property

    Public Overrides ReadOnly Property ShowColumnsHeader As Boolean
        Get
            Return _ActiveMinMaxLevelObject.ShowColumnsHeader
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        Dim i As Integer
        'get the min max object 
        For i = 0 To _RelatedObjects.Count - 1
            ' Matches on the exact class name only, so a subclass of these types is not selected.
            Select Case _RelatedObjects(i).GetType.Name
                Case "MinMaxLevelDay"
                    _ActiveMinMaxLevelObject = _RelatedObjects(i)
                Case "MinMaxLevelByTime"
                    _ActiveMinMaxLevelObject = _RelatedObjects(i)

                Case "MinMaxLevelWeight"
                    _ActiveMinMaxLevelObject = _RelatedObjects(i)
            End Select
        Next
    End Sub
    Public Overrides Function ReadData(primary As Byte, offset As UShort) As Boolean
        If MyBase.ReadData(primary, offset) Then
            ' The window copy runs before the Select Case, so MinMaxLevel is read from the data
            ' just loaded.
            MyBase.CopyData(DalnoMex.DataDirection.DataFromStructToWindow)

            ' Modes not listed here pass no names to RemoveUnUsedRelatedTables.
            Select Case Me.MinMaxLevel
                Case LevelControl.CM_ByTime

                    RemoveUnUsedRelatedTables({"MinMaxLevelWeight", "MinMaxLevelDay"})
                ' The soft minimum mode uses the same day table as the by-day mode.
                Case LevelControl.CM_ByDay, LevelControl.CM_SoftMin
                    RemoveUnUsedRelatedTables({"MinMaxLevelWeight", "MinMaxLevelByTime"})

                Case LevelControl.CM_ByWeight, LevelControl.CM_ByFlexWeight
                    RemoveUnUsedRelatedTables({"MinMaxLevelByTime", "MinMaxLevelDay"})
            End Select

            'copy minmaxlevel value from the loop to all objects
            For i = 0 To _RelatedObjects.Count - 1
                ' Each pass reassigns the active object, so after the loop it is the last related
                ' object. The caption and all later forwarding then go to that object.
                _ActiveMinMaxLevelObject = _RelatedObjects(i)
                _ActiveMinMaxLevelObject.LevelControl = Me.MinMaxLevel
            Next
            'to fix the caption of the related table  

            m_strTableCaption = _ActiveMinMaxLevelObject.TableCaption

            Return True
        Else
            Return False

        End If
    End Function

    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean
        Return _ActiveMinMaxLevelObject.TransmitData(Primery, offset)

    End Function

    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table.AddColumns(_ActiveMinMaxLevelObject.TableTotalColumns)
        dg_table.AddRows(_ActiveMinMaxLevelObject.TableTotalRows)
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        _ActiveMinMaxLevelObject.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return _ActiveMinMaxLevelObject.PrepareGridForDisplay(dg_display)

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        _ActiveMinMaxLevelObject.SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        _ActiveMinMaxLevelObject.ConvertDataFromStructureToDataTable(dg_table)
    End Sub

    ''' <summary>
    ''' AbortTransmit is accepted for the override but is not passed on to the active object.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        _ActiveMinMaxLevelObject.UpdateStruct(dg_table, dg_display)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        _ActiveMinMaxLevelObject.ValueValidation(row_num, col_num, dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Return _ActiveMinMaxLevelObject.LoadChart(dg_table, file_path, form_title)

    End Function


End Class
