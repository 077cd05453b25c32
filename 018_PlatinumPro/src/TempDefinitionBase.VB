Imports DalnoMex

Public Class TempDefinitionBase

    Inherits cPlatinumProTable
    Protected m_structTempDefinition As structTempDefinition

    Private m_listStructTempDefinition As New System.Collections.Generic.List(Of structTempDefinition)


    Sub New()
        m_intTableCommandID = 53
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_intRecordSize = (Len(m_structTempDefinition.DeviceId) + m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature", TypeOfIO.TYPE_OUTPUT))
    End Sub

    Protected Overrides Sub CopyDataForReceive()
        Dim intCommandPointer As Integer = 1
        Dim intRecordIndex As UInteger
        Dim intSensorPointer As UInteger
        Dim bytTempSensorNumber As Byte
        m_listStructTempDefinition.Clear()
        For intRecordIndex = 1 To m_intTableTotalRows
            m_structTempDefinition = New structTempDefinition
            Try
                ElementConverterA(conv_buf, m_structTempDefinition.DeviceId, DataDirection.Receive, intCommandPointer)
                For intSensorPointer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature", TypeOfIO.TYPE_OUTPUT) - 1
                    ElementConverterA(conv_buf, bytTempSensorNumber, DataDirection.Receive, intCommandPointer)
                    If m_structTempDefinition.TemperatureSensors Is Nothing Then m_structTempDefinition.TemperatureSensors = New List(Of Byte)
                    m_structTempDefinition.TemperatureSensors.Add(bytTempSensorNumber)
                Next
                m_listStructTempDefinition.Add(m_structTempDefinition)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        Dim intCommandPointer As Integer = 1
        Dim i, intSensorPointer As Integer
        Dim bytTempSensorNumber As Byte
        For i = 0 To m_intTableTotalRows - 1
            m_structTempDefinition = m_listStructTempDefinition(i)
            ElementConverterA(conv_buf, m_structTempDefinition.DeviceId, DataDirection.Transmit, intCommandPointer)
            For intSensorPointer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature", TypeOfIO.TYPE_OUTPUT) - 1
                bytTempSensorNumber = m_structTempDefinition.TemperatureSensors(intSensorPointer)
                ElementConverterA(conv_buf, bytTempSensorNumber, DataDirection.Transmit, intCommandPointer)
            Next
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Short
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_R_Layout1")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).Frozen = True
        For i = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature", TypeOfIO.TYPE_OUTPUT)
            If m_objDevicesGroupsManager.IsDeviceConnected("Temperature", i, TypeOfIO.TYPE_OUTPUT) Then
                dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Temp_Deff") & " " & i
            Else
                dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Temp_Deff") & " " & i
                dg_display.TheDataGrid.Columns(i).ReadOnly = True
            End If

        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = (1 + m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature", TypeOfIO.TYPE_OUTPUT))
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim intRow, intsecondColumn As Integer
        Dim strLocationName As String = ""
        For intRow = 0 To m_intTableTotalRows - 1
            m_structTempDefinition = m_listStructTempDefinition(intRow)
            If IsZone(m_structTempDefinition.DeviceId) Then
                strLocationName = m_objDevicesGroupsManager.ZoneDisplayName(m_structTempDefinition.DeviceId)
            Else
                strLocationName = m_objDevicesGroupsManager.GroupNameForDisplay(m_structTempDefinition.DeviceId) & " " & m_objDevicesGroupsManager.DeviceNumber(m_structTempDefinition.DeviceId)
            End If
            If strLocationName.Contains("Radiant") Then strLocationName = "Radiant " & m_objDevicesGroupsManager.DeviceNumber(m_structTempDefinition.DeviceId)
            dg_table(intRow, 0) = strLocationName
            For intsecondColumn = 1 To m_intTableTotalColumns - 1
                dg_table.AddData(m_structTempDefinition.TemperatureSensors(intsecondColumn - 1), intRow, intsecondColumn)
            Next
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i, intSecondColumn As Integer
        Dim shortModulePointer As Short = 0

        For i = 0 To m_listStructTempDefinition.Count - 1
            m_structTempDefinition = m_listStructTempDefinition(i)
            m_listStructTempDefinition.RemoveAt(i)
            For intSecondColumn = 1 To m_intTableTotalColumns - 1
                m_structTempDefinition.TemperatureSensors(intSecondColumn - 1) = 0
                If dg_table(i, intSecondColumn) <> "False" And dg_table(i, intSecondColumn) <> "0" Then 'For the first time dg_table(i, intSecondColumn) will be 0 or false
                    m_structTempDefinition.TemperatureSensors(intSecondColumn - 1) = 1 ' Have to convert from string to byte
                End If
            Next
            m_listStructTempDefinition.Insert(i, m_structTempDefinition)
        Next
    End Sub

    Private Function IsZone(ByVal DeviceID As Integer) As Boolean
        Return Not m_objDevicesGroupsManager.IsGroupExist(DeviceID)
    End Function

    Public Structure structTempDefinition
        Dim DeviceId As UInteger
        Dim TemperatureSensors As List(Of Byte)
    End Structure
End Class
