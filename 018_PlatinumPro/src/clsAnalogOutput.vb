' Builds the analog-output settings table, shows it in a grid and packs it for sending to the
' controller. SetRowsAndColsNum adds a minimum and a maximum volt column.
' ConvertDataFromStructureToDataTable fills those columns from the configurator, and
' ValueValidation checks each edit against 0 to 10. UpdateStruct rebuilds one transmit record per
' analog output channel from the table. CopyDataForTransmit then walks those records by index, so
' UpdateStruct must run first, or List.Item throws for a missing index.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports ControllerConfiguration.clsControllerConfiguratorManager
Imports DalnoMex.Utilities
Imports Ralsator.clsChickenUtilitiesApp

Public Class AnalogOutputBase
    Inherits cPlatinumProDevicesTableBaseClass

    Protected m_structAnalogOutDataForTransmit As structAnalogOutDataForTransmit
    Protected m_listObjAnalogOutDataForTransmit As New List(Of structAnalogOutDataForTransmit)

    ''' <summary>
    ''' Grid column indexes for the minimum and maximum volts; columns below 3 are left to the base
    ''' class.
    ''' </summary>
    Private Const MIN_VALUE_COLUMM As Byte = 3
    Private Const MAX_VALUE_COLUMM As Byte = 4

#Region " Properties "
    Protected Overrides Property CardKind As DalnoMex.CARD_KIND

    Protected Overrides Property IOType As DalnoMex.DeviceIOType

    ''' <summary>
    ''' Always returns Nothing, and any value assigned is ignored.
    ''' </summary>
    Protected Overrides Property ListDeviceDataForCard As List(Of Object)
        Get
            Return Nothing
        End Get
        Set(value As List(Of Object))
        End Set
    End Property

    ''' <summary>
    ''' Returns whichever record was last built or read by UpdateStruct or CopyDataForTransmit, so
    ''' it describes the last channel processed; assignments are ignored.
    ''' </summary>
    Protected Overrides Property TableStructData As Object
        Get
            Return m_structAnalogOutDataForTransmit
        End Get
        Set(value As Object)
        End Set
    End Property

    Protected Overrides Property TypeOfIO As DalnoMex.TypeOfIO
#End Region

#Region " Overrides Methods "
    Sub New()
        CardKind = DalnoMex.CARD_KIND.AO08
        IOType = DalnoMex.DeviceIOType.AnalogOut
        TypeOfIO = DalnoMex.TypeOfIO.Output
        m_intTableCommandID = 64
        ' The record size follows the fields of structAnalogOutDataForTransmit, so changing that
        ' structure changes this size.
        m_intRecordSize = Len(m_structAnalogOutDataForTransmit)
        ForDisplay = True
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        Dim type_of_io As DalnoMex.TypeOfIO = DalnoMex.TypeOfIO.Output
        Dim Data_IO As DalnoMex.DeviceIOType

        Dim y_counter As Integer
        Dim if_counter As Integer = 1
        Dim log_string As String = ""
        ' This first entry is logged before the loop, while log_string is still empty, and its
        ' last argument differs from the per-channel call.
        WriteLoggerFile("Platinum Pro/Install/AnalogOut", "CopyDataForTransmit", m_intControllerID, m_intTableCommandID, "Update Analog Device: " & log_string, 0, True, False, "", False, True)

        ' Reads the list built by UpdateStruct by position, so the list needs at least
        ' TotalAnalogOutputChannels entries.
        For y_counter = 0 To (m_objConfigurator.TotalAnalogOutputChannels - 1)

            m_structAnalogOutDataForTransmit = m_listObjAnalogOutDataForTransmit.Item(y_counter)

            ' Channels with no device (ID 0 or NONE_DEVICE_ID) are skipped entirely, with no
            ' conversion and no log entry.
            If m_structAnalogOutDataForTransmit.DeviceID <> 0 And m_structAnalogOutDataForTransmit.DeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                Dim group_name As String = m_objDevicesGroupsManager.GroupKeyName(CUInt(m_structAnalogOutDataForTransmit.DeviceID))
                Dim group_id As Int16 = m_objDevicesGroupsManager.GetGroupID(group_name, type_of_io)
                Dim dev_number As Int16 = m_objDevicesGroupsManager.DeviceNumber(m_structAnalogOutDataForTransmit.DeviceID)
                Dim channel_number As Int16 = m_structAnalogOutDataForTransmit.ChannelNumber
                Data_IO = m_objDevicesGroupsManager.GroupIOType(m_structAnalogOutDataForTransmit.DeviceID)

                ' if_counter is declared once outside the loop and passed to every conversion, so
                ' it is not reset between channels.
                ElementConverterA(conv_buf, m_structAnalogOutDataForTransmit.DeviceID, DalnoMex.DataDirection.fromBufferToData, if_counter)
                ElementConverterA(conv_buf, m_structAnalogOutDataForTransmit.ChannelNumber, DalnoMex.DataDirection.fromBufferToData, if_counter)


                ' group_id, dev_number and Data_IO are looked up only for this log text.
                log_string = String.Format("[Channel: {0}] , [Group: Name-{1} ID-{2}] , [Device Number:{3}] , [IO Type:{4}]", _
                                channel_number, group_name, group_id, _
                                dev_number, Data_IO)

                ElementConverterA(conv_buf, m_structAnalogOutDataForTransmit.MinimumVolt_Out, DalnoMex.DataDirection.fromBufferToData, if_counter)
                ElementConverterA(conv_buf, m_structAnalogOutDataForTransmit.MaximumVolt_Out, DalnoMex.DataDirection.fromBufferToData, if_counter)

                WriteLoggerFile("Platinum Pro/Install/AnalogOut", "CopyDataForTransmit", m_intControllerID, m_intTableCommandID, "Update Analog Device: " & log_string, 0, True, False, "", False, False)
            End If

        Next

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        MyBase.PrepareGridForDisplay(dg_display)
        dg_display.ColumnAlignment(MIN_VALUE_COLUMM) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(MAX_VALUE_COLUMM) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(MIN_VALUE_COLUMM).HeaderText = Language.Item("PP_Ana_Out1").ToString
        dg_display.TheDataGrid.Columns(MAX_VALUE_COLUMM).HeaderText = Language.Item("PP_Ana_Out2").ToString

        dg_display.ColumnFormat(MIN_VALUE_COLUMM) = "{0:0.0}"
        dg_display.ColumnFormat(MAX_VALUE_COLUMM) = "{0:0.0}"

        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        FillCommonData(dg_table)
        Dim temp_max_volt, temp_min_volt As Single

        Dim selectedDeviceID As Integer
        Dim counter_row As Int16
        ' Row r holds channel r + 1, so row 0 reads the configurator data of channel 1.
        For counter_row = 0 To CShort(m_intTableTotalRows - 1)

            temp_min_volt = m_objConfigurator.DeviceSpecailDataValue(CShort(counter_row + 1), DeviceSpecailData.AnalogOutMin)
            temp_max_volt = m_objConfigurator.DeviceSpecailDataValue(CShort(counter_row + 1), DeviceSpecailData.AnalogOutMax)

            selectedDeviceID = m_objHelper.SelectedDeviceIDByChannel(CShort(counter_row + 1))
            ' A channel with no selected device and a stored maximum of 0 shows 10 as its maximum,
            ' so it appears as 0.0 to 10.0; the minimum is left as stored.
            If selectedDeviceID = 0 Then
                If temp_max_volt = 0 Then temp_max_volt = 10
            End If

            dg_table.AddData(temp_min_volt, counter_row, MIN_VALUE_COLUMM)
            dg_table.AddData(temp_max_volt, counter_row, MAX_VALUE_COLUMM)

        Next

        ' Runs after the min and max cells are filled, so what it takes from dg_table includes
        ' them.
        MyBase.UpdateHelpArray(dg_table)
        UpdateChangesMonitorTracker(dg_table)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.SetRowsAndColsNum()
        ' Adds the minimum and maximum columns on top of the base class's count.
        m_intTableTotalColumns += 2
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Cleared first, so each call leaves exactly one record per channel, in channel order.
        m_listObjAnalogOutDataForTransmit.Clear()

        For counter_local As Integer = 1 To m_objConfigurator.TotalAnalogOutputChannels

            m_structAnalogOutDataForTransmit = New structAnalogOutDataForTransmit

            m_intChannelNumber = CType(counter_local, Short)
            ' ChannelNumber is zero-based: channel 1 is stored as 0 and read from table row 0.
            m_structAnalogOutDataForTransmit.ChannelNumber = (m_intChannelNumber - 1)
            m_structAnalogOutDataForTransmit.DeviceID = m_objHelper.SelectedDeviceIDByChannel(m_intChannelNumber)

            m_structAnalogOutDataForTransmit.MinimumVolt_Out = CType(dg_table(m_intChannelNumber - 1, MIN_VALUE_COLUMM, -1), Single)
            m_structAnalogOutDataForTransmit.MaximumVolt_Out = CType(dg_table(m_intChannelNumber - 1, MAX_VALUE_COLUMM, -1), Single)

            m_listObjAnalogOutDataForTransmit.Add(m_structAnalogOutDataForTransmit)

        Next

    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Columns before the volt columns get only the base class's validation.
        If col_num < MIN_VALUE_COLUMM Then
            MyBase.ValueValidation(row_num, col_num, dg_table)
            Exit Sub
        End If

        Dim data_vlaue As Object = dg_table(row_num, col_num, -1)
        Dim min_value As Object = 0
        Dim max_value As Object = 0

        ' A value that fails CheckMinus or is not numeric is silently replaced by the last
        ' accepted value in help_array, with no message.
        If Not CheckMinus(data_vlaue) Or Not IsNumeric(data_vlaue) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        min_value = 0
        ' Both volt columns share the range 0 to 10: 12.5 shows the limits and reverts, while 7.5
        ' is accepted.
        max_value = 10
        If Not CheckMinMaxValue(data_vlaue, min_value, max_value) Then
            ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Recording the accepted value means a later rejected entry reverts to it instead of an
        ' older one.
        help_array(row_num, col_num) = data_vlaue
        MyBase.ValueValidation(row_num, col_num, dg_table)

    End Sub

#End Region

#Region "Struct"
    ''' <summary>
    ''' One record per channel for transmission; its field order and types also fix m_intRecordSize.
    ''' </summary>
    Protected Structure structAnalogOutDataForTransmit
        Public DeviceID As Integer
        Public ChannelNumber As Int16
        Public MinimumVolt_Out As Single 'Volt
        Public MaximumVolt_Out As Single 'Volt
    End Structure

#End Region

End Class

#Region "Classes"

''' <summary>
''' Adds nothing of its own, so it uses the AO08 card kind, command ID 64 and all of the behaviour
''' above.
''' </summary>
Public Class AnalogOutputBroiler
    Inherits AnalogOutputBase


End Class

''' <summary>
''' Like AnalogOutputBroiler, it inherits everything from AnalogOutputBase unchanged.
''' </summary>
Public Class AnalogOutputLayers
    Inherits AnalogOutputBase


End Class
#End Region
