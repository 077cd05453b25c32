''' <summary>
''' The air capacity of each fan of the house: one record (the fan's device ID, its capacity) a
''' fan, as many as the controller's table holds. The house keeps them in its program configuration
''' (cProgramConfigData.FansCapacity), where the levels of ventilation look a fan up by its ID.
''' </summary>
Public Class FanAirCapacity
    Inherits cPlatinumProTable

    Private m_listFansCapacity As New List(Of ControllerFanAirCapacityData)

    Public Sub New()
        m_intTableCommandID = 66
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolReadTableSizeFromController = True
        m_intRecordSize = Len(New ControllerFanAirCapacityData)
    End Sub

    Public ReadOnly Property CapacityData As List(Of ControllerFanAirCapacityData)
        Get
            Return m_listFansCapacity
        End Get
    End Property

    Protected Overrides Sub CopyDataForReceive()
        Dim index As Integer = 1
        m_listFansCapacity.Clear()
        For i As Integer = 0 To m_intTableTotalRows - 1
            Dim objFan As New ControllerFanAirCapacityData
            ElementConverterA(conv_buf, objFan.DeviceID, DataDirection.DATA_TO_PC, index)
            ElementConverterA(conv_buf, objFan.AirCapacity, DataDirection.DATA_TO_PC, index)
            m_listFansCapacity.Add(objFan)
        Next
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        Dim index As Integer = 1
        For Each objFan As ControllerFanAirCapacityData In m_listFansCapacity
            ElementConverterA(conv_buf, objFan.DeviceID, DataDirection.DATA_TO_CONTROLLER, index)
            ElementConverterA(conv_buf, objFan.AirCapacity, DataDirection.DATA_TO_CONTROLLER, index)
        Next
    End Sub

    ''' <summary>
    ''' The fans' capacities, which the house keeps as its global configuration.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_listFansCapacity)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            Dim intID As Integer = m_listFansCapacity(i).DeviceID
            dg_table.AddData(m_objDevicesGroupsManager.GroupNameForDisplay(intID) & m_objDevicesGroupsManager.DeviceNumber(intID), i, 0)
            dg_table.AddData(CapacityToView(m_listFansCapacity(i).AirCapacity), i, 1)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.CaptionText = m_strTableCaption
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Fan").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("AirCapacity").ToString
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For i As Integer = 0 To m_intTableTotalRows - 1
            m_listFansCapacity(i) = New ControllerFanAirCapacityData With {.DeviceID = m_listFansCapacity(i).DeviceID, .AirCapacity = CapacityToTransmit(CSng(dg_table(i, 1, -1)))}
        Next
    End Sub

    ''' <summary>
    ''' An empty, non-numeric or negative entry, or one above 999999 (cfm) or 588581 (the other
    ''' unit), reverts to the last accepted value.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Not GeneralValidationOK(row_num, col_num, dg_table) Then Return
        Dim value As Object = dg_table(row_num, col_num, -1)
        Dim max As Object = If(CapacityUnit = CapcityUnits.cfm, 999999, 588581)
        If Not CheckMinMaxValue(value, 0, max) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End If
        help_array(row_num, col_num) = value
    End Sub

End Class
