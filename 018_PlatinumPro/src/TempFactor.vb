' Shows a read-only table of temperature sensors with their readings and factors, laid out like
' the humidity table but with scaled values. InitializeTable takes the sensor count from the
' Temperature group and derives the total data size from it. CopyData rebuilds m_listObjTempRead
' with one record per sensor through conv_buf. SetRowsAndColsNum,
' ConvertDataFromStructureToDataTable and PrepareGridForDisplay all use that count and index the
' list by row, so CopyData must come before the grid methods.
Option Explicit On
Imports DalnoMex
Imports System.Windows.Forms
Public Class TempFactor
    Inherits cPlatinumProTable

    Private Structure structTempRead
        Public DeviceID As Integer
        Public Read As Single
        Public Factor As Int16
    End Structure
    ''' <summary>
    ''' An unknown device ID returns the default structure, so Read is 0. The value returned is the
    ''' raw reading, not divided by 100 as it is in the grid.
    ''' </summary>
    Default Public ReadOnly Property TempRead(ByVal SensorID As Integer) As Single
        Get
            Return (From x In m_listObjTempRead Where x.DeviceID = SensorID).FirstOrDefault.Read
        End Get
    End Property
    Private m_structTempRead As structTempRead
    Private m_listObjTempRead As New List(Of structTempRead)
    Private m_intNOFInstalledTempSensor As Int16
    Private Const CHANNELS_PER_CARD As Integer = 9

    Public Sub New()

        m_intTableCommandID = 19
        _ShowColumnsHeader = True
        ' The record size is measured from structTempRead, so changing the structure's fields
        ' changes the size used in InitializeTable.
        m_intRecordSize = Utilities.sizeof(m_structTempRead)

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_intNOFInstalledTempSensor = m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature")
        ' Total size is sensor count × record size, so it is only meaningful after the count is
        ' set on the line above. For example, 6 sensors give six records' worth.
        m_intTotalTableDataSize = CInt(m_intNOFInstalledTempSensor * Me.m_intRecordSize)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' data will be cpied into structure
        Dim key_len As Integer = 1
        m_listObjTempRead.Clear()


        For Indx As Integer = 0 To m_intNOFInstalledTempSensor - 1


            m_structTempRead = Nothing
            ' The field order DeviceID, Read, Factor is the layout of each record in conv_buf.
            Utilities.ElementConverterA(conv_buf, m_structTempRead.DeviceID, data_direction, key_len)
            Utilities.ElementConverterA(conv_buf, m_structTempRead.Read, data_direction, key_len)
            Utilities.ElementConverterA(conv_buf, m_structTempRead.Factor, data_direction, key_len)
            m_listObjTempRead.Add(m_structTempRead)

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
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_Temperature"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("PP_Factor"))
        ' set format
        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        ' set columns as read only
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True

        ' Disconnected sensors get a grey factor cell, and this relies on CopyData having filled
        ' one list entry per row.
        For J As Integer = 0 To m_intNOFInstalledTempSensor - 1
            m_structTempRead = m_listObjTempRead(J)

            If Not m_objDevicesGroupsManager.IsDeviceConnected(CUInt(m_structTempRead.DeviceID)) Then
                dg_display.TheDataGrid.Rows(J).Cells(2).Style.BackColor = System.Drawing.Color.LightGray

            End If
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 3
        m_intTableTotalRows = m_intNOFInstalledTempSensor

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim I As Integer
        Dim sensor_id As String
        For I = 0 To m_intNOFInstalledTempSensor - 1
            m_structTempRead = m_listObjTempRead(I)
            ' The label is the group display name followed by the device number for every
            ' temperature sensor.
            sensor_id = CStr(m_objDevicesGroupsManager.DeviceNumber(m_structTempRead.DeviceID))

            dg_table.AddData(m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structTempRead.DeviceID)) & sensor_id, I, 0)
            If m_objDevicesGroupsManager.IsDeviceConnected(CUInt(m_structTempRead.DeviceID)) Then
                ' A raw Read of 10000 is treated as no reading even for a connected sensor, and it
                ' is shown the same way as a disconnected one.
                If m_structTempRead.Read = 10000 Then
                    dg_table(I, 1) = Language("PP_na")
                    dg_table(I, 2) = "- - -"
                Else
                    ' Read is in hundredths and Factor in thousandths: a raw 2350 gives 23.5 for
                    ' TempToView, and a Factor of 500 gives 0.5 for DiffToView. Both are then
                    ' shown with one decimal.
                    dg_table.AddData(Me.TempToView(m_structTempRead.Read / 100.0F), I, 1)
                    dg_table.AddData(DiffToView(CSng((m_structTempRead.Factor / 1000.0))), I, 2)
                End If
            Else
                dg_table(I, 1) = Language("PP_na")
                dg_table(I, 2) = "- - -"
            End If

        Next

        UpdateHelpArray(dg_table)
    End Sub


End Class
