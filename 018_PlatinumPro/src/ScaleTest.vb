' Reads a scale test table (command &H5A) into a read-only grid with one column per scale channel
' and rows for device, A/D reading and, in later layouts, weight. InitializeTable sizes the
' expected data from the memory version and, for Pro controller types, from the subtypes of the
' configured cards. It also sets PRO_Controllers and TotalChannel, which the later steps read.
' CopyDataForReceive decodes conv_buf into a list of records, and SetRowsAndColsNum sizes the
' grid. PrepareGridForDisplay and ConvertDataFromStructureToDataTable then index that list, so it
' must be filled before either of them runs.
Option Explicit On

Imports DalnoMex
Public Class ScaleTest
    Inherits cPlatinumProTable

#Region "There is no more structure, so this structre is not shown in the manual. This is just for the app to work - do not touch !!!! "
    ''' <summary>
    ''' The field order here matches the order CopyDataForReceive decodes them in. The constructor
    ''' takes the record size from this structure, so adding, removing or resizing fields changes
    ''' m_intRecordSize and every table size derived from it.
    ''' </summary>
    Private Structure structScaleTest
        Dim DeviceID As Integer
        Dim Weight As Single
        Dim A_to_D_Read As UShort
        Dim Channel As Byte
        Dim scaleStatus As Byte
    End Structure

#End Region

    Private m_structScaleTest As structScaleTest
    ''' <summary>
    ''' Holds one decoded record per channel in receive order; grid column i shows entry i - 1.
    ''' </summary>
    Private m_listObjScalesTestData As New List(Of structScaleTest)

    Private num As Int16
    Private SubType As Byte
    ''' <summary>
    ''' Number of records expected from Pro controllers, summed from card subtypes in
    ''' InitializeTable; it sets both the receive loop count and the grid column count for them.
    ''' </summary>
    Private TotalChannel As Int16
    ''' <summary>
    ''' Set only in the Case Else branch of InitializeTable, so for memory versions 1 to 22 it keeps
    ''' its earlier value, which is False on a new instance.
    ''' </summary>
    Private PRO_Controllers As Boolean
    Private ScaleXL As Boolean

    Sub New()
        m_intTableCommandID = &H5A
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
        m_boolReadTableSizeFromController = True
        ' With the field sizes listed in InitializeTable this is 4 + 4 + 2 + 1 + 1 = 12 bytes per
        ' channel.
        m_intRecordSize = Utilities.SizeOf(m_structScaleTest)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ScaleXL = False

        Select Case m_intMemoryVersion
            Case 1 To 14
                ' Memory versions 1 to 14 carry no Weight or scaleStatus, so each record is
                ' shortened by those two fields. With the sizes listed below that is 12 - 4 - 1 =
                ' 7 bytes, so 8 channels give 56 bytes.
                m_intTotalTableDataSize = m_objConfigurator.TotalCardChannels(4) * _
                 (m_intRecordSize - Utilities.SizeOf(m_structScaleTest.Weight) - _
                  Utilities.SizeOf(m_structScaleTest.scaleStatus))

                ' new fild added ScaleStatus
                ' 4 byte DeviceID;
                '	4 byte Weight;
                '	2 byte A_to_D_Read;
                '	1 byte Channel;
                ' 1   scaleStatus 
            Case 15 To 22 ' new scale
                m_intTotalTableDataSize = m_objConfigurator.TotalCardChannels(4) * Utilities.SizeOf(m_structScaleTest)

            ' Reached for memory version 23 and above, and for any value below 1; the size then
            ' depends on whether the controller type is one of the Pro family listed.
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.Pro, ControllerType.ProE, ControllerType.ProS, ControllerType.ProSL, ControllerType.ProEL, ControllerType.ProMSE, ControllerType.ProL, ControllerType.ProM, ControllerType.ProMS
                        PRO_Controllers = True
                    Case Else
                        If m_intMemoryVersion >= 26 Then
                            ScaleXL = True
                        Else
                            ScaleXL = False
                        End If
                        PRO_Controllers = False
                End Select

                If PRO_Controllers Then
                    TotalChannel = 0
                    m_intTotalTableDataSize = 0
                    ' num is the last card index; with no cards it is -1, the loop is skipped and
                    ' the size stays zero.
                    num = m_objConfigurator.TotalCards(4) - 1

                    For i As Int16 = 0 To num
                        SubType = m_objConfigurator.CardSubType(4, i)

                        ' Subtype 1 counts as six channels and 104 or 105 as two; any other
                        ' subtype adds nothing. Example: cards of subtypes 1, 104 and 7 give
                        ' TotalChannel 8 and a size of 8 records, 96 bytes at 12 bytes each.
                        If SubType = 1 Then

                            m_intTotalTableDataSize = m_intTotalTableDataSize + m_intRecordSize * 6
                            TotalChannel = TotalChannel + 6
                        ElseIf SubType = 104 Or SubType = 105 Then
                            m_intTotalTableDataSize = m_intTotalTableDataSize + m_intRecordSize * 2
                            TotalChannel = TotalChannel + 2
                        End If

                    Next
                Else
                    m_intTotalTableDataSize = m_objConfigurator.TotalCardChannels(4) * Utilities.SizeOf(m_structScaleTest)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds m_listObjScalesTestData from conv_buf. The number of records read for each
    ''' Table_Version must agree with the size set in InitializeTable and the columns set in
    ''' SetRowsAndColsNum.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()

        ' Any exception while reading is passed on to the caller, so a partial list is not
        ' shown as a completed receive.
        Try
            ' index is shared by every conversion call across the whole loop, so records are taken
            ' from conv_buf back to back, and the order of the calls must match the field order
            ' the controller sends.
            Dim index As Integer = 1

            ' Clearing first keeps records from an earlier receive out of the new list.
            m_listObjScalesTestData.Clear()

            Select Case Table_Version
                ' Layout 1 has no Weight or scaleStatus, matching the shortened record sized for
                ' memory versions 1 to 14; those fields stay zero in each entry.
                Case 1
                    For j As Integer = 1 To m_objConfigurator.TotalCardChannels(4)
                        m_structScaleTest = New structScaleTest
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.DeviceID, DataDirection.ReceiveDirection, index)
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.A_to_D_Read, DataDirection.ReceiveDirection, index)
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.Channel, DataDirection.ReceiveDirection, index)
                        m_listObjScalesTestData.Add(m_structScaleTest)
                    Next
                Case 2
                    For j As Integer = 1 To m_objConfigurator.TotalCardChannels(4)
                        m_structScaleTest = New structScaleTest
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.DeviceID, DataDirection.ReceiveDirection, index)
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.Weight, DataDirection.ReceiveDirection, index)
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.A_to_D_Read, DataDirection.ReceiveDirection, index)
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.Channel, DataDirection.ReceiveDirection, index)
                        Utilities.ElementConverterA(conv_buf, m_structScaleTest.scaleStatus, DataDirection.ReceiveDirection, index)
                        m_listObjScalesTestData.Add(m_structScaleTest)
                    Next
                Case Else
                    ' Pro controllers send TotalChannel records, counted from card subtypes,
                    ' rather than TotalCardChannels(4) records.
                    If PRO_Controllers Then
                        For j As Integer = 0 To TotalChannel - 1
                            m_structScaleTest = New structScaleTest
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.DeviceID, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.Weight, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.A_to_D_Read, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.Channel, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.scaleStatus, DataDirection.ReceiveDirection, index)

                            m_listObjScalesTestData.Add(m_structScaleTest)
                        Next

                    Else

                        For j As Integer = 1 To m_objConfigurator.TotalCardChannels(4)
                            m_structScaleTest = New structScaleTest
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.DeviceID, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.Weight, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.A_to_D_Read, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.Channel, DataDirection.ReceiveDirection, index)
                            Utilities.ElementConverterA(conv_buf, m_structScaleTest.scaleStatus, DataDirection.ReceiveDirection, index)

                            m_listObjScalesTestData.Add(m_structScaleTest)
                        Next
                    End If

            End Select
        Catch ex As Exception
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Makes the grid read-only, left-aligns the label column under a blank header and centres
    ''' every data column.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.ReadOnly = True
        ' Non-Pro columns are numbered 1 to n by position. Pro columns take the record's
        ' zero-based Channel plus one, so Channel 0 gives "-- 1 --", and the list must already
        ' hold at least one record per data column.
        If Not PRO_Controllers Then

            For i As Integer = 1 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = "-- " & i & " --"
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
        Else
            For i As Integer = 1 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = "-- " & m_listObjScalesTestData(i - 1).Channel + 1 & " --"
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Table_Version

            Case 1
                ' Version 1 shows only the device and A/D rows, while the other versions add a
                ' third row for weight; columns are one per channel plus label column 0.
                m_intTableTotalRows = 2
                m_intTableTotalColumns = m_objConfigurator.TotalCardChannels(4) + 1
            Case 2
                m_intTableTotalRows = 3
                m_intTableTotalColumns = m_objConfigurator.TotalCardChannels(4) + 1
            Case Else
                If Not PRO_Controllers Then
                    m_intTableTotalRows = 3
                    m_intTableTotalColumns = m_objConfigurator.TotalCardChannels(4) + 1
                Else
                    m_intTableTotalRows = 3
                    ' Relies on TotalChannel having been computed by InitializeTable.
                    m_intTableTotalColumns = TotalChannel + 1
                End If
        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Unlike CopyDataForReceive, an exception here is not passed on, and cells written before
        ' it keep their values.
        Try
            ' Row 0 holds the device group name and number, row 1 the raw A/D reading and row 2
            ' the weight formatted by WeightToView; column 0 holds the row labels.
            dg_table(0, 0) = Language("PP_Type")
            dg_table(1, 0) = Language("PP_A2D")

            Select Case Table_Version
                Case 1
                    ' Version 1 writes every record without checking NONE_DEVICE_ID.
                    For i As Integer = 1 To m_intTableTotalColumns - 1
                        m_structScaleTest = m_listObjScalesTestData(i - 1)
                        dg_table(0, i) = m_objDevicesGroupsManager.GroupNameForDisplay(m_structScaleTest.DeviceID) & " " & CStr(m_objDevicesGroupsManager.DeviceNumber(m_structScaleTest.DeviceID))
                        dg_table(1, i) = m_structScaleTest.A_to_D_Read
                    Next

                Case 2
                    dg_table(2, 0) = Language("PP_Weight")
                    For i As Integer = 1 To m_intTableTotalColumns - 1
                        m_structScaleTest = m_listObjScalesTestData(i - 1)
                        ' Channels with no device assigned show N/A in every row instead of a
                        ' looked-up name.
                        If m_structScaleTest.DeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                            dg_table(0, i) = "N/A"
                            dg_table(1, i) = "N/A"
                            dg_table(2, i) = "N/A"
                        Else
                            dg_table(0, i) = m_objDevicesGroupsManager.GroupNameForDisplay(m_structScaleTest.DeviceID) & " " & CStr(m_objDevicesGroupsManager.DeviceNumber(m_structScaleTest.DeviceID))
                            dg_table(1, i) = m_structScaleTest.A_to_D_Read
                            dg_table(2, i) = WeightToView(m_structScaleTest.Weight)
                        End If
                    Next

                Case Else
                    ' Both branches fill the cells the same way; only the column count set by
                    ' SetRowsAndColsNum differs.
                    If PRO_Controllers Then
                        dg_table(2, 0) = Language("PP_Weight")
                        For i As Integer = 1 To m_intTableTotalColumns - 1
                            m_structScaleTest = m_listObjScalesTestData(i - 1)
                            If m_structScaleTest.DeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                                dg_table(0, i) = "N/A"
                                dg_table(1, i) = "N/A"
                                dg_table(2, i) = "N/A"
                            Else
                                dg_table(0, i) = m_objDevicesGroupsManager.GroupNameForDisplay(m_structScaleTest.DeviceID) & " " & CStr(m_objDevicesGroupsManager.DeviceNumber(m_structScaleTest.DeviceID))
                                dg_table(1, i) = m_structScaleTest.A_to_D_Read
                                dg_table(2, i) = WeightToView(m_structScaleTest.Weight)
                            End If
                        Next
                    Else
                        dg_table(2, 0) = Language("PP_Weight")
                        For i As Integer = 1 To m_intTableTotalColumns - 1
                            m_structScaleTest = m_listObjScalesTestData(i - 1)
                            If m_structScaleTest.DeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                                dg_table(0, i) = "N/A"
                                dg_table(1, i) = "N/A"
                                dg_table(2, i) = "N/A"
                            Else
                                dg_table(0, i) = m_objDevicesGroupsManager.GroupNameForDisplay(m_structScaleTest.DeviceID) & " " & CStr(m_objDevicesGroupsManager.DeviceNumber(m_structScaleTest.DeviceID))
                                dg_table(1, i) = m_structScaleTest.A_to_D_Read
                                dg_table(2, i) = WeightToView(m_structScaleTest.Weight)
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
End Class
