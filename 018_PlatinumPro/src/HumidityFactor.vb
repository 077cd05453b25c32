' Shows a read-only table of humidity sensors, each with its reading and factor. InitializeTable
' sets the sensor count from device group sizes, and SetRowsAndColsNum sizes the grid from that
' same count. CopyData clears and rebuilds m_listObjHumidityRead with one record per sensor
' through conv_buf. ConvertDataFromStructureToDataTable and PrepareGridForDisplay index that list
' by row, so CopyData must run before either of them. m_structHumidityRead is scratch space reused
' by all these loops.
Option Explicit On
Imports DalnoMex
Imports System.Windows.Forms
Public Class HumidityFactor
    Inherits cPlatinumProTable

    Private Structure structHumidityRead
        Public DeviceID As Integer
        Public Read As Single
        Public Factor As Short
    End Structure
    ''' <summary>
    ''' Looks up a reading by device ID. An unknown ID yields the structure's default value, so Read
    ''' comes back as 0 instead of raising an error.
    ''' </summary>
    Default Public ReadOnly Property HumidityRead(ByVal SensorID As Integer) As Single
        Get
            Return (From x In m_listObjHumidityRead Where x.DeviceID = SensorID).FirstOrDefault.Read
        End Get
    End Property
    Private m_structHumidityRead As structHumidityRead
    Private m_listObjHumidityRead As New List(Of structHumidityRead)
    Private m_intNOFInstalledHumiditySensor As Int16

    Public Sub New()

        _ShowColumnsHeader = True
        m_intTableCommandID = 16

        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' From memory version 17 the egg room humidity group is counted too. For example, group
        ' maxima of 4, 1 and 2 give 7 sensors, or 5 below version 17.
        If MemoryVersion >= 17 Then

            m_intNOFInstalledHumiditySensor = m_objDevicesGroupsManager.MaxDevicesInGroup("HumidityIn") + m_objDevicesGroupsManager.MaxDevicesInGroup("HumidityOut") + _
                             m_objDevicesGroupsManager.MaxDevicesInGroup("EggRoomHum")
        Else
            ' get the number of humidity sensors from the devices groupmanager object
            m_intNOFInstalledHumiditySensor = m_objDevicesGroupsManager.MaxDevicesInGroup("HumidityIn") + m_objDevicesGroupsManager.MaxDevicesInGroup("HumidityOut")
        End If

    End Sub


    ''' <summary>
    ''' Each record is DeviceID, then Read, then a Short factor passed through dummy. Clearing the
    ''' list first makes its count equal the sensor count, which the row loops rely on.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim key_len As Integer = 1
        Dim dummy As Short
        Me.m_listObjHumidityRead.Clear()
        For Indx As Integer = 1 To m_intNOFInstalledHumiditySensor
            ' Resetting the scratch structure keeps fields from the previous sensor out of this
            ' record.
            m_structHumidityRead = Nothing
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHumidityRead.DeviceID, data_direction, key_len)
            Utilities.ElementConverterA(conv_buf, m_structHumidityRead.Read, data_direction, key_len)
            Utilities.ElementConverterA(conv_buf, dummy, data_direction, key_len)
            Me.m_structHumidityRead.Factor = dummy
            m_listObjHumidityRead.Add(m_structHumidityRead)

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' worst case scenario 
        dg_display.TheDataGrid.ReadOnly = True

        ' set the columns display properties 
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        For II As Int16 = 1 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(II) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' set headers
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Sensor"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_Humidity"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("PP_Factor"))
        ' set format
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"
        ' set columns as read only
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True
        ' Sensors that are not connected get a grey factor cell. This assumes CopyData already
        ' filled one list entry per row.
        For J As Integer = 0 To m_intNOFInstalledHumiditySensor - 1
            m_structHumidityRead = m_listObjHumidityRead(J)
            If Not m_objDevicesGroupsManager.IsDeviceConnected(CUInt(m_structHumidityRead.DeviceID)) Then
                dg_display.TheDataGrid.Rows(J).Cells(2).Style.BackColor = System.Drawing.Color.LightGray

            End If
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 3
        m_intTableTotalRows = m_intNOFInstalledHumiditySensor

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim I As Integer
        Dim sensor_id As String
        For I = 0 To m_intNOFInstalledHumiditySensor - 1
            m_structHumidityRead = m_listObjHumidityRead(I)
            ' The label is the group display name followed by the device number, except for
            ' HumidityOut sensors, which show the name alone.
            sensor_id = CStr(m_objDevicesGroupsManager.DeviceNumber(m_structHumidityRead.DeviceID))
            If m_objDevicesGroupsManager.GroupKeyName(CUInt(m_structHumidityRead.DeviceID)) = "HumidityOut" Then
                sensor_id = ""
            End If
            dg_table.AddData(m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structHumidityRead.DeviceID)) & sensor_id, I, 0)
            ' Connected sensors show the raw Read and Factor, rounded to whole numbers by the
            ' {0:0} format. Disconnected ones show PP_na and a dash placeholder, matching the grey
            ' factor cell set in PrepareGridForDisplay.
            If m_objDevicesGroupsManager.IsDeviceConnected(CUInt(m_structHumidityRead.DeviceID)) Then

                dg_table.AddData(m_structHumidityRead.Read, I, 1)
                dg_table.AddData(m_structHumidityRead.Factor, I, 2)
            Else
                dg_table(I, 1) = Language("PP_na")
                dg_table(I, 2) = "- - -"
            End If
        Next

        UpdateHelpArray(dg_table)
    End Sub

End Class
