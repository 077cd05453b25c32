' Maps each silo to the relay-card auger that feeds it and, on some controllers, a gender type. It
' moves that mapping between the controller buffer and an editable grid. InitializeTable builds
' the auger choice lists and sets the row count, which SetRowsAndColsNum, the receive loop and the
' grid methods rely on. Received records fill m_listObjstructSilo and, in parallel,
' m_listOfConnectedAuger with one auger number per row. The grid shows these rows, and
' ValueValidation rejects an auger already shown on another row while editing. UpdateStruct writes
' the chosen values back into the records that CopyDataForTransmit sends.
Imports System.Windows.Forms
Imports DalnoMex
Imports DevicesGroupsManager

Public Class AugerLayoutMemoryVersion22
    Inherits cPlatinumProTable
    Private m_objstructSilo As structSilo
    ''' <summary>
    ''' One record per silo row, in controller order. CopyDataForReceive fills the list and
    ''' UpdateStruct rewrites its entries in place.
    ''' </summary>
    Private m_listObjstructSilo As New List(Of structSilo)
    Private m_intTotalSilo As Byte
    ''' <summary>
    ''' Number of silo records read and grid rows shown. It is 4, or 8 on the listed controller
    ''' types with advance feed when any auger's device number is above 4.
    ''' </summary>
    Private DynamicSiloToRead As Byte
    ''' <summary>
    ''' Type names in index order, so a stored mType of 0 to 3 picks its name directly and a chosen
    ''' combo index can be stored as mType.
    ''' </summary>
    Private m_listStrType As New List(Of String)
    ''' <summary>
    ''' Display names of the auger relays, offered in the auger combo column after NONE.
    ''' </summary>
    Private m_listOfAuger As New List(Of String)

    Private m_intComboList As New List(Of Integer)
    ''' <summary>
    ''' Auger IDs already given to earlier rows during one UpdateStruct pass.
    ''' </summary>
    Private m_intCompareList As New List(Of Integer)
    ''' <summary>
    ''' Auger number as text for each grid row, by row index. ValueValidation uses it to spot an
    ''' auger already chosen on another row, and an empty string marks a freed row.
    ''' </summary>
    Private m_listOfConnectedAuger As New List(Of String)
    ''' <summary>
    ''' Wire layout of one record; the field order here is the order both copy routines read and
    ''' write.
    ''' </summary>
    Public Structure structSilo 'total length=6 bytes
        Dim SiloDeviceID As Integer '2 bytes
        Dim AugerDeviceID As Integer '2 bytes
        Dim mType As Integer '2 bytes
    End Structure


    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 215
        enable_send_to = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_intTotalSilo = m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay_card)
        m_listStrType.Clear()
        m_listStrType.AddRange(New String() {Language("PP_NONE"), Language("PP_Female"), Language("PP_Male"), Language("PP_Both")})
        ' Emptied here because CopyDataForReceive only appends to these lists, so a new read would
        ' otherwise land behind the old records.
        m_listObjstructSilo.Clear()

        m_listOfAuger.Clear()
        ' UpdateStruct turns combo index k+1 into m_intComboList(k), so it assumes index k of this
        ' name list and of the ID list below is the same auger.
        m_listOfAuger.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("Auger", CARD_KIND.RELAY_CARD, True).Select(Of String)(Function(x As Int16) (m_objDevicesGroupsManager.GroupNameForDisplay("Auger", CARD_KIND.RELAY_CARD) & x.ToString)))
        m_intComboList.Clear()
        m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("Auger", TypeOfIO.Relay_card, True))
        ' Refilled by CopyDataForReceive with one entry per received row.
        m_listOfConnectedAuger.Clear()


        ' The default of 4 rows holds for every other controller type and setting.
        DynamicSiloToRead = 4
        Select Case m_enumPlatinumType
            Case ControllerType.PlatinumElite224, _
                 ControllerType.PlatinumElite422, _
                 ControllerType.PlatinumUltimate82, _
                 ControllerType.PlatinumUltimate820
                If m_objProgramSetup.AdvanceFeed = True Then
                    ' Example: augers numbered 1, 2 and 6 give 8 rows because 6 is above 4, while
                    ' augers 1 to 4 keep 4 rows.
                    For i As Integer = 0 To m_intComboList.Count - 1
                        If m_objDevicesGroupsManager.DeviceNumber(m_intComboList(i)) > 4 Then
                            DynamicSiloToRead = 8
                        End If
                    Next
                End If
            Case Else


        End Select
    End Sub

    ''' <summary>
    ''' copy data from buffer with all other tables.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        ' The buffer is read from index 1, and ElementConverterA moves iByte past each field it
        ' converts.
        Dim iByte As Integer = 1
        Try
            For cnt As Integer = 0 To DynamicSiloToRead - 1
                ' Resets the reused structure to zeroed fields before each record is read.
                m_objstructSilo = Nothing
                ElementConverterA(conv_buf, m_objstructSilo.SiloDeviceID, DataDirection.ReceiveDataFromController, iByte)
                ElementConverterA(conv_buf, m_objstructSilo.AugerDeviceID, DataDirection.ReceiveDataFromController, iByte)
                ' Added once per record, so m_listOfConnectedAuger keeps one entry per row in the
                ' same order as m_listObjstructSilo.
                m_listOfConnectedAuger.Add(m_objDevicesGroupsManager.DeviceNumber(m_objstructSilo.AugerDeviceID))
                ElementConverterA(conv_buf, m_objstructSilo.mType, DataDirection.ReceiveDataFromController, iByte)
                ' Adding a structure stores a copy, so reusing m_objstructSilo on the next pass
                ' leaves earlier rows unchanged.
                m_listObjstructSilo.Add(m_objstructSilo)
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        ' Writes the same three fields in the same order and from the same start index as
        ' CopyDataForReceive reads them, so the wire layout matches in both directions.
        Dim iByte As Integer = 1
        Try
            For cnt As Integer = 0 To m_listObjstructSilo.Count - 1
                m_objstructSilo = m_listObjstructSilo(cnt)
                ElementConverterA(conv_buf, m_objstructSilo.SiloDeviceID, DataDirection.SendDataToController, iByte)
                ElementConverterA(conv_buf, m_objstructSilo.AugerDeviceID, DataDirection.SendDataToController, iByte)
                ElementConverterA(conv_buf, m_objstructSilo.mType, DataDirection.SendDataToController, iByte)
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub


#Region "Display Table"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 shows the silo number and cannot be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Column 2, the gender, is there only where SetRowsAndColsNum counts it.
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            ' Header keys run PP_AugerTable0, PP_AugerTable1 and, with the type column,
            ' PP_AugerTable2.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_AugerTable" & i)
        Next
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        If m_intTableTotalColumns > 2 Then dg_display.ColumnPresentation(2) = New DataGridViewComboBoxCell

        For j As Integer = 0 To m_intTableTotalRows - 1
            ' NONE goes in first, so a chosen index of 0 means no auger and index k+1 stands for
            ' m_listOfAuger(k); UpdateStruct subtracts 1 on that basis.
            dg_display.ComboCellList(j, 1) = Language("PP_NONE")
            For k As Int16 = 0 To m_listOfAuger.Count - 1
                dg_display.ComboCellList(j, 1) = m_listOfAuger(k)
            Next

            If m_intTableTotalColumns > 2 Then
                ' The type choices keep m_listStrType order, so the chosen index equals the mType
                ' value UpdateStruct stores.
                For k = 0 To m_listStrType.Count - 1
                    dg_display.ComboCellList(j, 2) = m_listStrType(k)
                Next
            End If
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Depends on InitializeTable having set DynamicSiloToRead first.
        m_intTableTotalRows = DynamicSiloToRead

        m_intTableTotalColumns = 2
        Select Case m_enumPlatinumType
            Case ControllerType.PlatinumElite224, _
                 ControllerType.PlatinumElite422, _
                 ControllerType.PlatinumUltimate82, _
                 ControllerType.PlatinumUltimate820
                If m_objProgramSetup.AdvanceFeed = True Then
                    ' This is the same condition that selects the three-column branches in
                    ' ConvertDataFromStructureToDataTable, UpdateStruct and ValueValidation.
                    m_intTableTotalColumns += 1
                End If
            Case Else

        End Select


    End Sub

    ''' <summary>
    ''' Fills each grid row from the received records, so m_listObjstructSilo must hold at least
    ''' m_intTableTotalRows entries.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case m_enumPlatinumType
            Case ControllerType.PlatinumElite224, _
                 ControllerType.PlatinumElite422, _
                 ControllerType.PlatinumUltimate82, _
                 ControllerType.PlatinumUltimate820


                If m_objProgramSetup.AdvanceFeed = True Then
                    For i As Integer = 0 To m_intTableTotalRows - 1
                        dg_table.Item(i, 0) = m_objDevicesGroupsManager.DeviceNumber(m_listObjstructSilo(i).SiloDeviceID)
                        ' A row without an auger shows NONE in both columns. Otherwise the type
                        ' name is looked up by mType, which must be 0 to 3.
                        If m_listObjstructSilo(i).AugerDeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                            dg_table.Item(i, 1) = Language("Relay_layout_Auger") & m_objDevicesGroupsManager.DeviceNumber(m_listObjstructSilo(i).AugerDeviceID)
                            dg_table.Item(i, 2) = m_listStrType(m_listObjstructSilo(i).mType)
                        Else
                            dg_table.Item(i, 1) = Language("PP_NONE")
                            dg_table.Item(i, 2) = Language("PP_NONE")
                        End If
                    Next
                Else
                    For i As Integer = 0 To m_intTableTotalRows - 1
                        dg_table.Item(i, 0) = m_objDevicesGroupsManager.DeviceNumber(m_listObjstructSilo(i).SiloDeviceID)
                        If m_listObjstructSilo(i).AugerDeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                            dg_table.Item(i, 1) = Language("Relay_layout_Auger") & m_objDevicesGroupsManager.DeviceNumber(m_listObjstructSilo(i).AugerDeviceID)
                        Else
                            dg_table.Item(i, 1) = Language("PP_NONE")
                        End If
                    Next
                End If
              
            Case Else
                For i As Integer = 0 To m_intTableTotalRows - 1
                    dg_table.Item(i, 0) = m_objDevicesGroupsManager.DeviceNumber(m_listObjstructSilo(i).SiloDeviceID)
                    If m_listObjstructSilo(i).AugerDeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                        dg_table.Item(i, 1) = Language("Relay_layout_Auger") & m_objDevicesGroupsManager.DeviceNumber(m_listObjstructSilo(i).AugerDeviceID)
                    Else
                        dg_table.Item(i, 1) = Language("PP_NONE")
                    End If
                Next
        End Select
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Walks the rows top to bottom and reads the chosen combo indexes from dg_display, not the
    ''' text in dg_table.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            m_intCompareList.Clear()

            Select Case m_enumPlatinumType
                Case ControllerType.PlatinumElite224, _
                     ControllerType.PlatinumElite422, _
                     ControllerType.PlatinumUltimate82, _
                     ControllerType.PlatinumUltimate820


                    If m_objProgramSetup.AdvanceFeed = True Then
                        For i As Integer = 0 To m_intTableTotalRows - 1
                            m_objstructSilo = m_listObjstructSilo(i)
                            ' Index 0 is NONE; any other index n maps to m_intComboList(n - 1).
                            If dg_display.Item(i, 1) = 0 Then
                                m_objstructSilo.AugerDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
                            Else
                                ' An auger already taken by an earlier row is set to NONE, so the
                                ' first row keeps it. Example: rows 0 and 2 both pick index 3; row
                                ' 0 gets m_intComboList(2) and row 2 gets NONE.
                                If m_intCompareList.Contains(m_intComboList((dg_display.Item(i, 1) - 1))) Then
                                    m_objstructSilo.AugerDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
                                Else
                                    m_objstructSilo.AugerDeviceID = m_intComboList((dg_display.Item(i, 1) - 1))
                                End If
                            End If
                            m_intCompareList.Add(m_objstructSilo.AugerDeviceID)
                            ' List items are copies, so the edited structure is written back by
                            ' removing it and inserting it again at the same index.
                            m_listObjstructSilo.RemoveAt(i)
                            ' The chosen type index is stored unchanged, matching m_listStrType
                            ' order.
                            m_objstructSilo.mType = dg_display.Item(i, 2)
                            m_listObjstructSilo.Insert(i, m_objstructSilo)
                        Next
                    Else
                        ' Without advance feed there is no type column, so mType keeps the value
                        ' received from the controller.
                        For i As Integer = 0 To m_intTableTotalRows - 1
                            m_objstructSilo = m_listObjstructSilo(i)
                            If dg_display.Item(i, 1) = 0 Then
                                m_objstructSilo.AugerDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
                            Else
                                If m_intCompareList.Contains(m_intComboList((dg_display.Item(i, 1) - 1))) Then
                                    m_objstructSilo.AugerDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
                                Else
                                    m_objstructSilo.AugerDeviceID = m_intComboList((dg_display.Item(i, 1) - 1))
                                End If
                            End If
                            m_intCompareList.Add(m_objstructSilo.AugerDeviceID)
                            m_listObjstructSilo.RemoveAt(i)
                            m_listObjstructSilo.Insert(i, m_objstructSilo)
                        Next
 
                    End If
                   
                Case Else
                    ' Same auger handling as above, with mType left as received.
                    For i As Integer = 0 To m_intTableTotalRows - 1
                        m_objstructSilo = m_listObjstructSilo(i)
                        If dg_display.Item(i, 1) = 0 Then
                            m_objstructSilo.AugerDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
                        Else
                            If m_intCompareList.Contains(m_intComboList((dg_display.Item(i, 1) - 1))) Then
                                m_objstructSilo.AugerDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
                            Else

                                m_objstructSilo.AugerDeviceID = m_intComboList((dg_display.Item(i, 1) - 1))
                            End If
                        End If
                        m_intCompareList.Add(m_objstructSilo.AugerDeviceID)
                        m_listObjstructSilo.RemoveAt(i)
                        m_listObjstructSilo.Insert(i, m_objstructSilo)
                    Next

            End Select
           
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ValueValidation(row_num As Int32, col_num As Int32, ByRef dg_table As datagridTable)
        ' Column 1 holds an auger name and column 2 a type name.
        Dim TmpValueToCheck As Object = dg_table.Item(row_num, col_num)
        Select Case col_num
            Case 1
                If TmpValueToCheck <> Language("PP_NONE") Then
                    ' Only the auger number that ends the name is kept and compared. For example,
                    ' "Auger 12" is stored as "12".
                    Dim TmpChar As String = System.Text.RegularExpressions.Regex.Match(TmpValueToCheck, "\d+$").Value

                    ' Rejects an auger number already listed for any row, this one included, by
                    ' restoring the previous cell value.
                    If m_listOfConnectedAuger.Contains(TmpChar) Then
                        dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                    Else
                        ' Replaces this row's entry, so the auger the row held before becomes free
                        ' for the other rows.
                        m_listOfConnectedAuger.RemoveAt(row_num)
                        m_listOfConnectedAuger.Insert(row_num, TmpChar)
                        help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
                    End If

                Else
                    dg_table.Item(row_num, col_num) = Language("PP_NONE")
                    help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
                    ' The row's auger is free again for the other rows.
                    m_listOfConnectedAuger(row_num) = ""


                    ' When the type column is present, clearing the auger also clears the type.
                    Select Case m_enumPlatinumType
                        Case ControllerType.PlatinumElite224, _
                             ControllerType.PlatinumElite422, _
                             ControllerType.PlatinumUltimate82, _
                             ControllerType.PlatinumUltimate820
                            If m_objProgramSetup.AdvanceFeed = True Then
                                dg_table.Item(row_num, col_num + 1) = Language("PP_NONE")
                                help_array(row_num, col_num + 1) = dg_table.Item(row_num, col_num + 1)
                            End If
                    End Select
                End If
            Case 2
                ' A type cannot be set on a row that has no auger, so such an edit is reverted.
                If dg_table.Item(row_num, col_num - 1) = Language("PP_NONE") Then
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                Else

                End If

        End Select
    End Sub

#End Region

End Class
