' Converts a controller table of speed limits, one record per tunnel or exhaust fan on analog
' output or controller cards, to and from a three-column grid. InitializeTable counts those fans,
' and SetRowsAndColsNum turns that count into the row count. CopyDataForReceive decodes conv_buf
' into a list of records, and ConvertDataFromStructureToDataTable shows that list in the grid.
' ValueValidation checks each edit against help_array, and UpdateStruct copies the edited minimum
' and maximum back into the list. CopyDataForTransmit then encodes the list into conv_buf again.
Imports System.Windows.Forms
Imports DalnoMex
Imports System.Math
Imports SolnoLio
Imports help = DalnoMex


Public Class SpeedFanLevelsSTD
    Inherits cPlatinumProTable

   ''' <summary>
   ''' One fan record: its FanCode, which gives its display name and number, and its minimum and
   ''' maximum speed setting.
   ''' </summary>
   Private Structure SpeedLevelSTDStruct
      Dim FanCode As UInteger
      Dim Minimum As Short
      Dim Maximum As Short
   End Structure

   ''' <summary>
   ''' Records in buffer order, one per fan; m_objSpeedFanLevels is a working copy, since reading a
   ''' structure from the list gives a copy that cannot be edited in place.
   ''' </summary>
   Private m_listObjSpeedFanLevels As New List(Of SpeedLevelSTDStruct)
   Private m_objSpeedFanLevels As SpeedLevelSTDStruct

   Private m_listStrColumnsHeaders As New List(Of String)
   ''' <summary>
   ''' Analog output fans plus controller card fans; this count sets both the record count read and
   ''' the grid row count.
   ''' </summary>
   Private m_intTotalSpeedFan As Byte
   Private m_intTotalSpeedFanAnalogOut As Byte 'Tunel + Exhaust
   Private m_intTotalSpeedFanVirtualCard As Byte 'Tunel + Exhaust



   Sub New()

      m_intTableCommandID = 160

      _ShowColumnsHeader = True
      enable_send_to = True

      m_boolReadTableSizeFromController = True


   End Sub


   Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

      MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


      m_intRecordSize = 8

      ' Tunnel plus exhaust fans on analog output modules, e.g. 2 tunnel and 1 exhaust give 3;
      ' with 1 tunnel fan on a controller card the total is 4 rows.
      m_intTotalSpeedFanAnalogOut = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.AnalogOutputModule) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.AnalogOutputModule)
      m_intTotalSpeedFanVirtualCard = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.CARD_CNTR) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.CARD_CNTR)

      m_intTotalSpeedFan = m_intTotalSpeedFanAnalogOut + m_intTotalSpeedFanVirtualCard


   End Sub

   Protected Overrides Sub CopyDataForReceive()

      ' Starts at 1, and the same variable goes to every field conversion in the order FanCode,
      ' Minimum, Maximum, matching CopyDataForTransmit.
      Dim curr_indx As Integer = 1
      Dim i As Integer
      Dim lngFanCodeVal As UInteger

      Try

         ' Cleared first so a repeated receive replaces the records instead of appending; exactly
         ' m_intTotalSpeedFan records are then read.
         m_listObjSpeedFanLevels.Clear()

         For i = 0 To m_intTotalSpeedFan - 1

            m_objSpeedFanLevels = New SpeedLevelSTDStruct

            Call help.Utilities.ElementConverterA(conv_buf, lngFanCodeVal, DataDirection.INPUT, curr_indx)
            m_objSpeedFanLevels.FanCode = lngFanCodeVal
            Call help.Utilities.ElementConverterA(conv_buf, m_objSpeedFanLevels.Minimum, DataDirection.INPUT, curr_indx)
            Call help.Utilities.ElementConverterA(conv_buf, m_objSpeedFanLevels.Maximum, DataDirection.INPUT, curr_indx)


            m_listObjSpeedFanLevels.Add(m_objSpeedFanLevels)

         Next

      Catch Ex As Exception
         Throw
      End Try

   End Sub

   Protected Overrides Sub CopyDataForTransmit()

      Dim curr_indx As Integer = 1
      Dim i As Integer
      Dim intTemp As Integer

      Try

         ' Writes one record per list entry, which after a receive equals the fan total.
         For i = 0 To m_listObjSpeedFanLevels.Count - 1

            m_objSpeedFanLevels = m_listObjSpeedFanLevels(i)

            intTemp = m_objSpeedFanLevels.FanCode
            Call help.Utilities.ElementConverterA(conv_buf, intTemp, DataDirection.OUTPUT, curr_indx)
            Call help.Utilities.ElementConverterA(conv_buf, m_objSpeedFanLevels.Minimum, DataDirection.OUTPUT, curr_indx)
            Call help.Utilities.ElementConverterA(conv_buf, m_objSpeedFanLevels.Maximum, DataDirection.OUTPUT, curr_indx)

         Next

      Catch Ex As Exception
         Throw
      End Try

   End Sub

   Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

      Dim col_num As Short

      Try

         ' Header keys get the column number appended, giving PP_STD_Var_Speed_Setting0 to
         ' PP_STD_Var_Speed_Setting2.
         For col_num = 0 To CShort(m_intTableTotalColumns - 1)
            dg_display.TheDataGrid.Columns(col_num).HeaderText = Language("PP_STD_Var_Speed_Setting" & col_num)
         Next

         dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

         ' Column 0 holds fan names only; the minimum and maximum columns are centered and shown
         ' as whole numbers.
         dg_display.TheDataGrid.Columns(0).ReadOnly = True

         For col_num = 1 To CShort(m_intTableTotalColumns - 1)
            dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(col_num) = "{0:0}"
         Next


         dg_display.TheDataGrid.Visible = True

         PrepareGridForDisplay = True


      Catch Ex As Exception
         ' Any grid error is reported as False instead of being thrown.
         PrepareGridForDisplay = False
      End Try

   End Function


   Public Overrides Sub SetRowsAndColsNum()

      m_intTableTotalRows = m_intTotalSpeedFan
      ' Three columns: fan name, minimum, maximum.
      m_intTableTotalColumns = 3

   End Sub

   Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

      Dim i, j As Integer


      Try


         ' j is the running row across the four loops, so their counts together cover rows 0 to
         ' the fan total minus one; in the first loop i and j are equal.
         j = 0
         'Tunel Analog Out
         For i = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.AnalogOutputModule) - 1
            ' The label is the group display name, a space and the device number, both taken from
            ' that row's FanCode.
            dg_table(i, 0) = m_objDevicesGroupsManager.GroupNameForDisplay(m_listObjSpeedFanLevels(i).FanCode) & " " & m_objDevicesGroupsManager.DeviceNumber(m_listObjSpeedFanLevels(i).FanCode)
            j += 1
         Next

         'Exhaust Analog Out
         For i = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.AnalogOutputModule) - 1
            dg_table(j, 0) = m_objDevicesGroupsManager.GroupNameForDisplay(m_listObjSpeedFanLevels(j).FanCode) & " " & m_objDevicesGroupsManager.DeviceNumber(m_listObjSpeedFanLevels(j).FanCode)
            j += 1
         Next

         'Tunel Virtual Analog Out
         For i = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.CARD_CNTR) - 1
            dg_table(j, 0) = m_objDevicesGroupsManager.GroupNameForDisplay(m_listObjSpeedFanLevels(j).FanCode) & " " & m_objDevicesGroupsManager.DeviceNumber(m_listObjSpeedFanLevels(j).FanCode)
            j += 1
         Next

         'Exhaust Virtual Analog Out
         For i = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.CARD_CNTR) - 1
            dg_table(j, 0) = m_objDevicesGroupsManager.GroupNameForDisplay(m_listObjSpeedFanLevels(j).FanCode) & " " & m_objDevicesGroupsManager.DeviceNumber(m_listObjSpeedFanLevels(j).FanCode)
            j += 1
         Next




         For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 1) = m_listObjSpeedFanLevels(i).Minimum
            dg_table(i, 2) = m_listObjSpeedFanLevels(i).Maximum
         Next

         ' Snapshots the grid into help_array, which ValueValidation uses to restore rejected
         ' entries.
         Call UpdateHelpArray(dg_table)

      Catch Ex As Exception
         Throw
      End Try

   End Sub


   Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

      Dim i As Integer


      Try

         For i = 0 To m_intTableTotalRows - 1

            ' Copy, remove, edit and reinsert at the same index, because the list returns a copy
            ' of the structure.
            m_objSpeedFanLevels = m_listObjSpeedFanLevels(i)
            m_listObjSpeedFanLevels.RemoveAt(i)

            ' Grid values are narrowed to Short when stored.
            m_objSpeedFanLevels.Minimum = dg_table(i, 1)
            m_objSpeedFanLevels.Maximum = dg_table(i, 2)

            m_listObjSpeedFanLevels.Insert(i, m_objSpeedFanLevels)

         Next
      Catch Ex As Exception
         Throw
      End Try

   End Sub


   Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

      Dim min_value As Object = 0
      Dim max_value As Object = 0

      Dim txt_msg As String
      Dim val_str As Object


      val_str = dg_table(row_num, col_num)

      Select Case col_num

         ' The name column is read-only, so it needs no check.
         Case 0


         Case 1

            min_value = 0
            max_value = 100

            ' Minimum must be 0 to 100; a rejected value is put back from help_array.
            If Not help.Utilities.CheckMinMaxValue(val_str, min_value, max_value) Then

               help.Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
               dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else
               ' Raising the minimum above the maximum pulls the maximum up too, e.g. minimum 70
               ' with maximum 50 sets the maximum to 70, and help_array records it so a later
               ' restore keeps it.
               If Val(val_str) > Val(dg_table(row_num, col_num + 1)) Then
                  dg_table(row_num, col_num + 1) = Val(val_str)
                  help_array(row_num, col_num + 1) = Val(dg_table(row_num, col_num + 1))
               End If
               help_array(row_num, col_num) = val_str
            End If

         Case 2
            ' The maximum's lower bound is the row's current minimum, e.g. with minimum 30 a
            ' maximum of 20 is rejected and restored.
            min_value = Val(dg_table(row_num, col_num - 1))   'The Max Value must be BE Greater than the Min Value 
            max_value = 100

            If Not help.Utilities.CheckMinMaxValue(val_str, min_value, max_value) Then
               txt_msg = Language("PB_Message5")
               Call help.Utilities.ShowMinMaxMsg(txt_msg, min_value, max_value)
               dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
               help_array(row_num, col_num) = val_str
            End If

      End Select

   End Sub


End Class
