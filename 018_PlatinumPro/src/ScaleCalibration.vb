' Reads the controller's scale calibration table (command 17) and shows it in a read-only grid
' with channel, device type, factor and an optional offset column. InitializeTable decides, from
' the controller type and memory version, whether the table follows the total digital-input
' channel count and whether the offset column is shown. It also sizes the expected data and fills
' TotalChannel, which CopyDataForReceive and SetRowsAndColsNum use later, so it must run before
' them. CopyDataForReceive unpacks the records into a list, SetRowsAndColsNum sets the grid shape,
' and ConvertDataFromStructureToDataTable writes one grid row per record.
Imports DalnoMex

Public Class ScaleCalibration
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Scratch record reused while parsing and filling rows; the list below keeps the received
    ''' records in the order they arrive.
    ''' </summary>
    Private m_structScaleCalibrationData As structScaleCalibration
    Private m_listStructScaleCalibrationData As New List(Of structScaleCalibration)

    Structure structScaleCalibration
        Dim DeviceID As Integer
        Dim Offset As Int16
        Dim Factor As Single
        Dim Channel As Byte
    End Structure

    ''' <summary>
    ''' Calibration channels summed per input card in InitializeTable; used only when
    ''' PRO_Controllers is False and Table_Version is 3 or more.
    ''' </summary>
    Private TotalChannel As Int16
    ''' <summary>
    ''' True when the record count follows the total digital-input channel count rather than the
    ''' per-card subtypes.
    ''' </summary>
    Private PRO_Controllers As Boolean
    ''' <summary>
    ''' True when the grid shows a fourth column with each record's Offset.
    ''' </summary>
    Private AddOffset As Boolean

    Sub New()
        ' The 2.23's Scale Calibration command, as the Pro's Scale Test (90) and Scale Layout (56) are the 2.23's.
        m_intTableCommandID = 17
        m_intRecordSize = Utilities.SizeOf(m_structScaleCalibrationData)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' These are reset because TotalChannel and the data size accumulate with += further down,
        ' so a second call would otherwise double the counts.
        m_intTotalTableDataSize = 0
        TotalChannel = 0
        AddOffset = False


        ' Every branch assigns PRO_Controllers. For example, PRO_G5 sets both flags, a 301MB at
        ' memory version 20 sets only PRO_Controllers, and a 301MB at version 24 falls to the last
        ' Else with only AddOffset set.
        Select Case m_enumPlatinumType
            Case ControllerType.PRO_CBC, ControllerType.PRO_CBF, ControllerType.PRO_CBF1A, ControllerType.PRO_CBFCF, ControllerType.PRO_CBFLT, ControllerType.PRO_G5, ControllerType.PRO_G6
                PRO_Controllers = True
                AddOffset = True
            Case Else
                If ((m_enumPlatinumType = ControllerType.PLATINUM_301Classic) Or (m_enumPlatinumType = ControllerType.PLATINUM_301MB)) And (m_intMemoryVersion < 22) Then
                    PRO_Controllers = True
                ElseIf ((m_enumPlatinumType = ControllerType.PLATINUM_301Classic) Or (m_enumPlatinumType = ControllerType.PLATINUM_301MB)) And (m_intMemoryVersion >= 26) Then
                    PRO_Controllers = True
                    AddOffset = True
                Else
                    PRO_Controllers = False
                    AddOffset = True
                End If

        End Select

        Select Case MyBase.Table_Version
            Case 1, 2
                m_intTotalTableDataSize = m_intRecordSize * (m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT))
            Case Else
                If PRO_Controllers Then
                    m_intTotalTableDataSize = m_intRecordSize * (m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT))
                Else
                    ' TotalCards is the last card index; with no input cards it is -1, the loop
                    ' does not run and the data size stays 0.
                    Dim TotalCards As Int16 = m_objConfigurator.TotalCards(CARD_KIND.DIGITAL_INPUT) - 1
                    Dim CardSubType As Byte

                    For i As Int16 = 0 To TotalCards
                        CardSubType = m_objConfigurator.CardSubType(CARD_KIND.DIGITAL_INPUT, i)
                        ' Example: one subtype-1 card and one subtype-104 card give 8 records, so
                        ' the size is 8 record sizes and TotalChannel is 8. Cards of any other
                        ' subtype add nothing.
                        If CardSubType = 1 Then
                            m_intTotalTableDataSize += m_intRecordSize * 6
                            TotalChannel += 6
                        ElseIf CardSubType = 104 Or CardSubType = 105 Then
                            m_intTotalTableDataSize += m_intRecordSize * 2
                            TotalChannel += 2
                        End If
                    Next
                End If

        End Select

    End Sub

    Protected Overrides Sub CopyDataForReceive()
        ' reading_offset is passed to every ElementConverterA call and never reset, so the records
        ' are taken one after another from conv_buf, starting at offset 1.
        Dim reading_offset As Integer = 1
        Dim TotalChannels As Int32
        Dim i As Integer

        ' Cleared so that a repeated receive replaces the records instead of appending to them.
        m_listStructScaleCalibrationData.Clear()

        Select Case MyBase.Table_Version
            Case 1, 2
                ' Same channel count that InitializeTable used to size the data for versions 1 and
                ' 2, so parsing reads exactly the expected number of records.
                TotalChannels = m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT) - 1
                For i = 0 To TotalChannels
                    m_structScaleCalibrationData = New structScaleCalibration
                    Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.DeviceID, DataDirection.Request, reading_offset)
                    Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Offset, DataDirection.Request, reading_offset)
                    Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Factor, DataDirection.Request, reading_offset)
                    Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Channel, DataDirection.Request, reading_offset)
                    ' The stored channel is raised by one before display, so a received 0 shows as
                    ' channel 1.
                    m_structScaleCalibrationData.Channel += 1
                    m_listStructScaleCalibrationData.Add(m_structScaleCalibrationData)
                Next
            Case Else
                If PRO_Controllers Then
                    TotalChannels = m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT) - 1
                    For i = 0 To TotalChannels
                        m_structScaleCalibrationData = New structScaleCalibration
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.DeviceID, DataDirection.Request, reading_offset)
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Offset, DataDirection.Request, reading_offset)
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Factor, DataDirection.Request, reading_offset)
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Channel, DataDirection.Request, reading_offset)
                        m_structScaleCalibrationData.Channel += 1
                        m_listStructScaleCalibrationData.Add(m_structScaleCalibrationData)
                    Next
                Else
                    ' Uses the TotalChannel computed in InitializeTable; if it is 0 the loop does
                    ' not run and the list stays empty.
                    TotalChannels = TotalChannel - 1
                    For i = 0 To TotalChannels
                        m_structScaleCalibrationData = New structScaleCalibration
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.DeviceID, DataDirection.Request, reading_offset)
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Offset, DataDirection.Request, reading_offset)
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Factor, DataDirection.Request, reading_offset)
                        Utilities.ElementConverterA(conv_buf, m_structScaleCalibrationData.Channel, DataDirection.Request, reading_offset)
                        m_structScaleCalibrationData.Channel += 1
                        m_listStructScaleCalibrationData.Add(m_structScaleCalibrationData)
                    Next

                End If


        End Select


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = MyBase.Language("PP_Channel")
        dg_display.TheDataGrid.Columns(1).HeaderText = MyBase.Language("PP_Type")
        dg_display.TheDataGrid.Columns(2).HeaderText = MyBase.Language("PP_Factor")
        ' The offset column is set up only when AddOffset is true, since some layouts from
        ' SetRowsAndColsNum have just three columns.
        If AddOffset Then
            dg_display.TheDataGrid.Columns(3).HeaderText = MyBase.Language("PP_Offset")
            dg_display.ColumnFormat(3) = "{0:0}"
            dg_display.TheDataGrid.Columns(3).ReadOnly = True
        End If


        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        ' On 301-and-up controllers the factor column is locked as well.
        If (m_boolPlatinumVersion301AndUp) Then
            dg_display.TheDataGrid.Columns(2).ReadOnly = True
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Example: version 3 on a non-PRO controller with TotalChannel 8 gives 4 columns and 8
        ' rows; versions 1 and 2 always get 4 columns.
        Select Case MyBase.Table_Version
            Case 1, 2
                m_intTableTotalColumns = 4
                m_intTableTotalRows = m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT)
            Case Else
                ' At table version 3 and up, the 301 Classic gets three columns when no offset is shown.
                If (m_enumPlatinumType = ControllerType.PLATINUM_301Classic) And Not AddOffset Then
                    m_intTableTotalColumns = 3
                    m_intTableTotalRows = m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT)
                Else
                    ' The non-PRO row count comes from TotalChannel, the same count
                    ' CopyDataForReceive reads, so each row has a record.
                    If Not PRO_Controllers Then
                        m_intTableTotalColumns = 4
                        m_intTableTotalRows = TotalChannel
                    Else
                        If AddOffset Then
                            m_intTableTotalColumns = 4
                        Else
                            m_intTableTotalColumns = 3
                        End If
                        m_intTableTotalRows = m_objConfigurator.TotalCardChannels(CARD_KIND.DIGITAL_INPUT)
                    End If

                End If

        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Int32
        Dim s As String = "{0:0}"
        Dim factor As Object

        ' Rows index straight into the received list, so the row count must not exceed the number
        ' of records parsed, or Item(i) fails.
        For i = 0 To m_intTableTotalRows - 1
            m_structScaleCalibrationData = m_listStructScaleCalibrationData.Item(i)
            dg_table(i, 0) = m_structScaleCalibrationData.Channel
            ' The type column shows the device's group display name followed by its device number.
            dg_table(i, 1) = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structScaleCalibrationData.DeviceID)) & " " & CInt(m_objDevicesGroupsManager.DeviceNumber(m_structScaleCalibrationData.DeviceID))
            ' Example: a factor of 12.4 shows as "12" when the group display name is "Scale" and
            ' as "12.400" for any other group.
            If (m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structScaleCalibrationData.DeviceID)) <> "Scale") Then
                s = "{0:0.000}"
            Else
                s = "{0:0}"
            End If

            factor = m_structScaleCalibrationData.Factor
            ' In LBS mode the factor is divided by 2.2026 before formatting; for example, 4.4052
            ' in a non-Scale group shows as "2.000".
            If MyBase.WeightUnit = WeightUnits.LBS Then
                factor = factor / 2.2026
            End If
            dg_table(i, 2) = String.Format(s, factor)

            If AddOffset Then
                dg_table(i, 3) = m_structScaleCalibrationData.Offset
            End If
        Next

        MyBase.UpdateHelpArray(dg_table)

    End Sub

End Class
