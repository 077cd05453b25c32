' Builds the relay table. The grid shows each relay channel with its device, an appended Open or
' Close label, and a normally-closed check box, and its contents are turned back into records for
' the controller. ConvertDataFromStructureToDataTable fills the grid from the configurator and the
' device groups. UpdateStruct then reads the grid back for connected channels only, and
' CopyDataForTransmit packs DeviceID, ChannelNumber and the NC byte of records that have a device
' into conv_buf. SetRowsAndColsNum and AddRowsAndColumnsToDatatable add the extra NC column, which
' every method reaches through NC_COLUMM (index 3). RelayLayoutBroiler and RelayLayoutLayers add
' nothing to the base.
Imports DalnoMex
Imports ControllerConfiguration
Imports ControllerConfiguration.clsControllerConfiguratorManager

Public Class RelayLayoutBase
    Inherits cPlatinumProDevicesTableBaseClass

    Private Structure RelayStructForTransmit
        Dim DeviceID As Integer
        Dim ChannelNumber As Short
        Dim IsNormalyClose As Byte
    End Structure

    Private m_structRelayDataForTransmit As RelayStructForTransmit
    Private m_listObjRelayDataForTransmit As List(Of RelayStructForTransmit)
    Private m_strListOpenClose As Dictionary(Of Byte, String)
    ''' <summary>
    ''' NONE, OPEN and CLOSE are the keys into m_strListOpenClose that pick the label appended to a
    ''' channel's device name.
    ''' </summary>
    Private Const NC_COLUMM As Byte = 3, NONE As Byte = 0, OPEN As Byte = 1, CLOSE As Byte = 2

    Protected Overloads Overrides Property CardKind As DalnoMex.CARD_KIND
    Protected Overloads Overrides Property IOType As DalnoMex.DeviceIOType
    Protected Overloads Overrides Property TypeOfIO As DalnoMex.TypeOfIO
    Protected Overloads Overrides Property ListDeviceDataForCard As List(Of Object)
    Protected Overloads Overrides Property TableStructData As Object

    Public Sub New()
        MyBase.New()
        m_listObjRelayDataForTransmit = New List(Of RelayStructForTransmit)
        m_strListOpenClose = New Dictionary(Of Byte, String)
        CardKind = DalnoMex.CARD_KIND.CARD_RELAY
        IOType = DalnoMex.DeviceIOType.RELAY
        TypeOfIO = DalnoMex.TypeOfIO.NC
        m_intTableCommandID = 50
        m_intRecordSize = Len(m_structRelayDataForTransmit)
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        CHANNEL_STRING = Language("PP_Relay")

        If m_objProgramSetup.ExtensionFirstCardNumber > 0 Then
            ' The first extension channel is the one after the last channel on the cards before
            ' it: with 8 relay channels per card and first extension card 2, it is 8 * 2 + 1 = 17.
            ' When ExtensionFirstCardNumber is 0, the field keeps its previous value.
            m_intExtansionFirstChannelNumber = m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.CARD_RELAY) * m_objProgramSetup.ExtensionFirstCardNumber + 1
        End If
        ' The labels are rebuilt on every call, and Clear stops Dictionary.Add from throwing on
        ' keys already present when InitializeTable runs again.
        m_strListOpenClose.Clear()
        m_strListOpenClose.Add(NONE, "")
        m_strListOpenClose.Add(OPEN, " " & Language("PP_Open"))
        m_strListOpenClose.Add(CLOSE, " " & Language("PP_Close"))
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        MyBase.CopyDataForTransmit()
        Dim i As Integer, index As Integer = 1

        For i = 0 To m_listObjRelayDataForTransmit.Count - 1
            m_structRelayDataForTransmit = m_listObjRelayDataForTransmit(i)
            If m_structRelayDataForTransmit.DeviceID <> 0 And m_structRelayDataForTransmit.DeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                ElementConverterA(conv_buf, m_structRelayDataForTransmit.DeviceID, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_structRelayDataForTransmit.ChannelNumber, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_structRelayDataForTransmit.IsNormalyClose, DataDirection.ToByteArray, index)
            End If
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        PrepareGridForDisplay = MyBase.PrepareGridForDisplay(dg_display)
        ' The whole grid is read-only; the NC column set up below shows its Boolean value as a
        ' check box.
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.TheDataGrid.Columns(NC_COLUMM).HeaderText = Language("PP_NormalyClose")
        dg_display.ColumnAlignment(NC_COLUMM) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnPresentation(NC_COLUMM) = New DataGridViewCheckBoxCell

        Return True
    End Function


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        FillCommonData(dg_table)

        Dim bIsNormalyClosed As Byte
        Dim intKey As Integer
        Dim bytOpenClose As Byte = 0

        For k As Short = 0 To m_intTableTotalRows - 1
            bytOpenClose = 0
            If Not header_rows_list.Contains(k) Then
                ' Row k shows channel k + 1, so the NC flag is looked up by the one-based channel
                ' number.
                bIsNormalyClosed = m_objConfigurator.DeviceSpecailDataValue(CShort(k + 1), ControllerConfiguration.clsControllerConfiguratorManager.DeviceSpecailData.RelayNC)
                dg_table.AddData(bIsNormalyClosed, k, NC_COLUMM)

                intKey = m_objHelper.SelectedDeviceIDByChannel(k + 1)
                ' Rows whose selected device key is 0 or below keep their name without any label.
                If intKey > 0 Then
                    ' Group key names are compared in upper case, and OPEN is tested first. A name
                    ' holding both words gets the Open label, and one holding neither appends the
                    ' empty NONE text.
                    If m_objDevicesGroupsManager.GroupKeyName(intKey).ToUpper.Contains("OPEN") Then
                        bytOpenClose = OPEN
                    ElseIf m_objDevicesGroupsManager.GroupKeyName(intKey).ToUpper.Contains("CLOSE") Then
                        bytOpenClose = CLOSE
                    End If
                    ' The label already starts with a space, so it is joined straight onto the
                    ' text in column 1 of the same row.
                    dg_table.AddData(dg_table(k, 1) & m_strListOpenClose(bytOpenClose), k, 1)
                End If
            End If
        Next
        UpdateHelpArray(dg_table)
        UpdateChangesMonitorTracker(dg_table)
    End Sub

    ''' <summary>
    ''' The NC column holds a flag, which its check box shows.
    ''' </summary>
    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As datagridTable)
        dg_table.AddColumns(m_intTableTotalColumns)
        dg_table.GetDataTable.Columns(NC_COLUMM).DataType = GetType(Boolean)
        dg_table.AddRows(m_intTableTotalRows)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.SetRowsAndColsNum()
        ' Adds one column on top of the base count, for the NC flag at index 3.
        m_intTableTotalColumns += 1
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_listObjRelayDataForTransmit.Clear()
        ' Only connected channels get records. The NC flag is read from the row of the channel,
        ' which is the channel number minus one.
        For i As Integer = 0 To m_objHelper.NumberOfConnectedChannels - 1
            m_structRelayDataForTransmit = Nothing
            m_intChannelNumber = m_objHelper.ConnectedChannels(i)
            m_structRelayDataForTransmit.ChannelNumber = m_intChannelNumber - 1
            m_structRelayDataForTransmit.DeviceID = m_objHelper.SelectedDeviceIDByChannel(m_intChannelNumber)
            m_structRelayDataForTransmit.IsNormalyClose = 0

            ' The cell is compared as text: "False" or "0" leaves IsNormalyClose at 0, and any
            ' other value, such as "True", sets it to 1.
            If dg_table(m_intChannelNumber - 1, NC_COLUMM) <> "False" And dg_table(m_intChannelNumber - 1, NC_COLUMM) <> "0" Then
                m_structRelayDataForTransmit.IsNormalyClose = 1
            End If

            m_listObjRelayDataForTransmit.Add(m_structRelayDataForTransmit)
        Next

    End Sub

End Class

Public Class RelayLayoutBroiler
    Inherits RelayLayoutBase

End Class

Public Class RelayLayoutLayers
    Inherits RelayLayoutBase

End Class
