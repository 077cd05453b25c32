' Two table classes move controller settings between the shared byte buffer conv_buf and an
' editable grid. The feed inventory table keeps one weight record per silo in a dictionary keyed 1
' to the silo count, plus the active feed bin stored as a device address. Its data flows receive,
' then display, then validate, then update, then transmit. The variable heaters table picks one of
' three record layouts from Table_Version in InitializeTable, and CopyData dispatches on the same
' version, so InitializeTable must run before any copy or property access.
Imports DalnoMex
Imports System.Runtime.InteropServices

Public Class Sys_NewFeedInventory
    Inherits cPlatinumProTable


#Region "VB NET CLASS DECLERATIONS BLOCK"
    ' Counter Struct:
    Protected Structure structFeedInventorySetPoint
        ''' <summary>
        ''' Field order is the order CopyDataForReceive reads and CopyDataForTransmit writes, and
        ''' the constructor takes the record size from this structure.
        ''' </summary>
        Dim DeviceID As Integer
        Dim SiloChannel As Short
        Dim SiloWeight As Single
    End Structure
	
    ''' <summary>
    ''' Keys run from 1 to m_intNumberOfSilos and are created only by CopyDataForReceive, so reads
    ''' and updates before a receive find no entry.
    ''' </summary>
    Private m_listObjSiloData As Dictionary(Of Integer, structFeedInventorySetPoint) = New Dictionary(Of Integer, structFeedInventorySetPoint)
	''' <summary>
	''' Parallel to m_intListActiveFeeder: the same index gives a bin's display text here and its
	''' device ID there, and index 0 is the Both/All choice.
	''' </summary>
	Private m_strListActiveFeeder As Generic.List(Of String) = New Generic.List(Of String)
	Private m_intListActiveFeeder As Generic.List(Of Integer) = New Generic.List(Of Integer)
#End Region

#Region "Class Specific Memebrs"

    ''' <summary>
    ''' Scratch copy reused by the property, the copy routines and UpdateStruct; it holds no state
    ''' between calls.
    ''' </summary>
    Private m_objSiloData As structFeedInventorySetPoint
    ''' <summary>
    ''' Holds a device address, or 0 or NONE_DEVICE_ID for no bin, not an ActiveFeedBin value.
    ''' </summary>
    Private m_intActiveSilo As Integer
    Protected m_enumActiveSilo As DalnoMex.ActiveFeedBin

#End Region

    ''' <summary>
    ''' Command 128 identifies this table, the column header is hidden, and the table may be sent
    ''' on.
    ''' </summary>
    Public Sub New()
        ' The table command ID for this table:
        Me.m_intTableCommandID = 128
        MyBase._ShowColumnsHeader = False
        ' Define the struct size of this table:
        m_intRecordSize = Utilities.sizeof(m_objSiloData)
        Me.enable_send_to = True

    End Sub

    ' Define the variables this table are using:

    Default Public Property Silo_Weight(ByVal SiloID As Integer) As Single
        Set(ByVal value As Single)
            ' The dictionary returns a copy of the structure, so the weight is changed on the copy
            ' and the entry is replaced by Remove and Add; a missing SiloID throws
            ' KeyNotFoundException from Item.
            m_objSiloData = m_listObjSiloData.Item(SiloID)
            m_listObjSiloData.Remove(SiloID)
            m_objSiloData.SiloWeight = value
            m_listObjSiloData.Add(SiloID, m_objSiloData)
        End Set
        Get
            Return m_listObjSiloData.Item(SiloID).SiloWeight
        End Get

    End Property

    ''' <summary>
    ''' Read/write access to the active feed bin (only the active feed bin is permitted to be changed from this Class)
    ''' </summary>
    ''' <value>The active silo label.</value>
    ''' <returns>A member of the <see cref="ActiveFeedBin"/> enumeration that provides the number (if any) of the active feed bin.</returns>
    ''' <remarks>Use this property only when the Feed Sensing system is disabled (property <see cref="cPlatinumProTable.FeedScaleFlag">FeedScaleFlag</see> is <b>False</b>).
    ''' </remarks>
    Public Property ActiveFeedBin() As DalnoMex.ActiveFeedBin
        Get
            Return m_intActiveSilo
        End Get
        Set(ByVal value As DalnoMex.ActiveFeedBin)
            ' The two branches differ only in the value stored for None: NONE_DEVICE_ID while a
            ' silo device is connected, 0 otherwise.
            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo") Then
                If value = DalnoMex.ActiveFeedBin.None Then
                    m_intActiveSilo = m_objDevicesGroupsManager.NONE_DEVICE_ID
                Else
                    Dim objDevice As DalnoMex.DeviceID
                    ' The enum value minus one becomes the device number, so a value of 2 gives
                    ' device number 1 in group 17 as a relay, and Addr packs these into the stored
                    ' address.
                    objDevice.DeviceNumber = CShort(value - 1)
                    objDevice.GroupID = 17
                    objDevice.IOType = DalnoMex.DeviceIOType.Relay
                    m_intActiveSilo = objDevice.Addr
                End If

            Else
                If value = DalnoMex.ActiveFeedBin.None Then
                    m_intActiveSilo = 0
                Else
                    Dim objDevice As DalnoMex.DeviceID
                    objDevice.DeviceNumber = CShort(value - 1)
                    objDevice.GroupID = 17
                    objDevice.IOType = DalnoMex.DeviceIOType.Relay
                    m_intActiveSilo = objDevice.Addr
                End If
            End If
        End Set
    End Property

    ' Other Class Specific Methods

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Entry 0 is the Both choice and entries 1 and 2 name bins 1 and 2; the matching IDs are 0
        ' and the relay device IDs of silos 1 and 2.
        m_strListActiveFeeder.AddRange({CStr(Language.Item("PP_Both")), _
                                         Language.Item("PP_ActiveFeedBin") & "1", Language.Item("PP_ActiveFeedBin") & "2"})
        m_intListActiveFeeder.AddRange({0, m_objDevicesGroupsManager.ToDeviceID("Silo", 1, DalnoMex.DeviceIOType.Relay), m_objDevicesGroupsManager.ToDeviceID("Silo", 2, DalnoMex.DeviceIOType.Relay)})

        ' With four silos, the loop adds bins 3 and 4, giving five entries in each list, and entry
        ' 0 is relabelled All.
        If m_intNumberOfSilos > 2 Then
            ' Add the feed bin names from 3 and onward
            For intCounter As Short = 3 To m_intNumberOfSilos
                m_strListActiveFeeder.Add(Language.Item("PP_ActiveFeedBin") & " " & intCounter)
                m_intListActiveFeeder.Add(m_objDevicesGroupsManager.ToDeviceID("Silo", intCounter, DalnoMex.DeviceIOType.Relay))
            Next

            ' Fix the name of the first entry to All
            m_strListActiveFeeder.Item(0) = CStr(Language.Item("PP_ALL"))
        End If

        ' The buffer holds one record per silo followed by one Integer for the active bin, so
        ' three silos take three record sizes plus the size of an Integer.
        m_intTotalTableDataSize = m_intRecordSize * m_intNumberOfSilos + Utilities.sizeof(m_intActiveSilo)

    End Sub

    Protected Overrides Sub CopyDataForReceive()
        ' One offset variable is passed to every converter call in field order, starting at 1, so
        ' the active bin is read right after the last silo record.
        Dim intOffset As Integer = 1
        For intCountSilos = 1 To m_intNumberOfSilos
            ' A fresh structure for each silo keeps no field values from the previous record.
            m_objSiloData = New structFeedInventorySetPoint
            Utilities.ElementConverterA(conv_buf, m_objSiloData.DeviceID, CInt(DataDirection.READ_DATA), intOffset)
            Utilities.ElementConverterA(conv_buf, m_objSiloData.SiloChannel, CInt(DataDirection.READ_DATA), intOffset)
            Utilities.ElementConverterA(conv_buf, m_objSiloData.SiloWeight, CInt(DataDirection.READ_DATA), intOffset)
            ' Assigning by key stores the record whether or not the key already exists.
            m_listObjSiloData.Item(intCountSilos) = m_objSiloData
        Next
        ' Active FeedBin
        Utilities.ElementConverterA(conv_buf, m_intActiveSilo, CInt(DataDirection.READ_DATA), intOffset)
    End Sub
    Protected Overrides Sub CopyDataForTransmit()

        Dim intOffset As Integer = 1
        ' The loop counts from 0 but reads key count+1, so keys 1 to m_intNumberOfSilos must
        ' exist, which a prior receive provides.
        For intCountSilos = 0 To m_intNumberOfSilos - 1
            ' Fill the set point strcutre m_structSetPoints with the value of the current iteration (m_listSpeed(intCountElements))
            m_objSiloData = m_listObjSiloData.Item(intCountSilos + 1)
            Utilities.ElementConverterA(conv_buf, m_objSiloData.DeviceID, CInt(DataDirection.WRITE_DATA), intOffset)
            Utilities.ElementConverterA(conv_buf, m_objSiloData.SiloChannel, CInt(DataDirection.WRITE_DATA), intOffset)
            Utilities.ElementConverterA(conv_buf, m_objSiloData.SiloWeight, CInt(DataDirection.WRITE_DATA), intOffset)
        Next
        ' Active FeedBin
        Utilities.ElementConverterA(conv_buf, m_intActiveSilo, CInt(DataDirection.WRITE_DATA), intOffset)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds fixed labels, so it is left-aligned and read-only; column 1 holds the
        ' editable values.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        ' With no silo device connected, the row just after the silo rows, at index
        ' m_intNumberOfSilos, carries the bin list; only the non-FeedScaleFlag branch first turns
        ' that cell into a combo box.
        If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo") Then

            If FeedScaleFlag Then

                For intCounter = 0 To m_strListActiveFeeder.Count - 1
                    dg_display.CellFormat(intCounter, 1) = "{0:0}"
                    dg_display.ComboCellList(CInt(m_intNumberOfSilos), 1) = m_strListActiveFeeder.Item(intCounter)
                Next
            Else
                dg_display.CellPresentation(CInt(m_intNumberOfSilos), 1) = New DataGridViewComboBoxCell
                For intCounter = 0 To m_strListActiveFeeder.Count - 1
                    dg_display.CellFormat(intCounter, 1) = "{0:0}"
                    dg_display.ComboCellList(CInt(m_intNumberOfSilos), 1) = m_strListActiveFeeder.Item(intCounter)
                Next
            End If
        Else
            ' When connected, the list has one entry more than there are silos, so stopping at
            ' Count-2 formats only the silo rows; with two silos, the list has 3 entries and rows
            ' 0 and 1 are formatted.
            For intCounter = 0 To m_strListActiveFeeder.Count - 2
                dg_display.CellFormat(intCounter, 1) = "{0:0}"
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' NewFeedInventory is unique: set the # of rows and cols based on the number of silos for this recipe
    ''' </summary>
    ''' <remarks>
    ''' The active feed bin is treated as an addition to the number of silos (bug fix)
    ''' </remarks>
    Public Overrides Sub SetRowsAndColsNum()
        ' Rows equal the silo count, plus one active-bin row only when no silo device is connected
        ' and FeedScaleFlag is False; with three silos, that gives 4 rows, and 3 in every other
        ' case.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = m_intNumberOfSilos
        If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo") Then
            m_intTableTotalRows = m_intNumberOfSilos + 1
            If FeedScaleFlag Then
                m_intTableTotalRows -= 1
            End If
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim intRowCounter As Integer
        Dim intRow As Short

        ' The label replaces "#" with the 1-based silo number, and the weight passes through
        ' WeightToViewNoFormat and is shown with no decimals.
        For intRowCounter = 0 To m_intNumberOfSilos - 1
            ' Column #0
            dg_table(intRowCounter, 0, -1) = Language.Item("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString.Replace("#", CStr(intRowCounter + 1))
            ' Column #1
            dg_table(intRowCounter, 1, -1) = CStr(String.Format("{0:0}", WeightToViewNoFormat(m_listObjSiloData.Item(intRowCounter + 1).SiloWeight)))

        Next

        If Not FeedScaleFlag Then
            If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo") Then
                ' After the loop, intRowCounter equals the silo count, so the active bin goes in
                ' the extra row that SetRowsAndColsNum adds under the same two conditions.
                dg_table(intRowCounter, 0, -1) = Language.Item("Sys_FeedInv_Struct.Active_Silo")
                ' Address 0 selects entry 0 (Both/All); any other address is turned into a list
                ' index by DeviceNumber.
                If m_intActiveSilo = 0 Then
                    intRow = m_intActiveSilo
                Else
                    intRow = m_objDevicesGroupsManager.DeviceNumber(m_intActiveSilo)
                End If
                dg_table(intRowCounter, 1, -1) = m_strListActiveFeeder.Item(intRow)
            End If
        End If
        ' Save this data into the help array. It will be printed in the opening of Print Screen
        UpdateHelpArray(dg_table)

    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim intRowCounter As Integer
        Dim sngDataToWrite As Single
        For intRowCounter = 0 To m_intNumberOfSilos - 1
            ' Column #0
            ' No need to read from the screen: will be artifically set accroding to active feeder
            ' Column #1
            sngDataToWrite = WeightToTransmit(CSng(dg_display.Item(intRowCounter, 1)))
            ' Fill the set point strcutre m_objSetPoints with the value of the current iteration (m_listSpeed(intCountElements))
            m_objSiloData = m_listObjSiloData.Item(intRowCounter + 1)
            ' Remove the value of the structure from the dictionary
            m_listObjSiloData.Remove(intRowCounter + 1)
            ' Fill the structure with the new value
            m_objSiloData.SiloWeight = sngDataToWrite
            ' Insert the update structure with the new value in the dictionary
            m_listObjSiloData.Add(intRowCounter + 1, m_objSiloData)
        Next
        ' Active FeedBin
        If Not FeedScaleFlag Then
            If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo") Then
                ' intRowCounter now equals the silo count, so this reads the active-bin row; its
                ' value is used as an index into m_intListActiveFeeder, so index 0 stores 0 and
                ' index 2 stores silo 2's relay ID.
                m_intActiveSilo = m_intListActiveFeeder.Item(CByte(dg_display.Item(intRowCounter, 1)))
            End If
        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim objMinValue As Object = 0
        Dim objMaxValue As Object = 0
        Dim objGivenValue As Object

        ' An empty cell is not an error: the last accepted value from help_array is put back.
        objGivenValue = dg_table(row_num, col_num, -1)

        ' Return the value as we got it at this stage.
        If objGivenValue.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num

            ' Only silo rows are checked; a negative or non-numeric entry is reverted without a
            ' message.
            Case 0 To m_intNumberOfSilos - 1
                If Not Utilities.CheckMinus(objGivenValue) Or Not IsNumeric(objGivenValue) Then
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                    Exit Sub
                End If
                objMinValue = 0

                ' The upper limit depends on the weight unit in use; the lower limit is always 0.
                If weight_unit = WeightUnits.METRIC Then
                    objMaxValue = 99999
                Else
                    objMaxValue = 220258
                End If

            ' Other rows, such as the active-bin row, are left as entered.
            Case Else
                Exit Sub
        End Select

        ' An out-of-range entry shows the limits and reverts; an accepted one updates help_array,
        ' so later invalid entries revert to it.
        If Not Utilities.CheckMinMaxValue(objGivenValue, objMinValue, objMaxValue) Then
            Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), objMinValue, objMaxValue)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objGivenValue
        End If

    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As Generic.List(Of Object))
        ' Appends one weight per silo in silo order 1 to N to the caller's list, adding nothing
        ' else.
        For curr_silo As Integer = 0 To m_intNumberOfSilos - 1
            VariablesList.Add(m_listObjSiloData.Item(curr_silo + 1).SiloWeight)
        Next
    End Sub

End Class

Public Class Sys_VariabletHeaters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Version 1 layout; its field order is the order CopyDataVer1 uses.
    ''' </summary>
    Private Structure Sys_VariableHeaters_Struct
        Dim Low_Output_Temp_Diff As Single
        Dim High_Output_Temp_Diff As Single
        Dim VarHeatMode As Byte
    End Structure

    ''' <summary>
    ''' Version 2 puts ResponseTime before VarHeatMode, the same order CopyDataVer2 uses.
    ''' </summary>
    Private Structure Sys_VariableHeaters_Struct_Ver2
        Dim Low_Output_Temp_Diff As Single
        Dim High_Output_Temp_Diff As Single
        Dim ResponseTime As Short
        Dim VarHeatMode As Byte

    End Structure

    ''' <summary>
    ''' Version 3 has no VarHeatMode and adds the two Diff fields before ResponseTime.
    ''' </summary>
    Private Structure Sys_VariableHeaters_Struct_Ver3
        Dim Low_Output_Temp_Diff As Single
        Dim High_Output_Temp_Diff As Single
        Dim Diff_Above_Heat As Single
        Dim Diff_Below_Heat As Single
        Dim ResponseTime As Short

    End Structure

    ''' <summary>
    ''' Declared as Object so it can hold any of the three layouts, and members are reached by late
    ''' binding; a property works only if the current layout has that field, so VarHeatMode needs
    ''' version 1 or 2, the Diff fields version 3, and ResponseTime version 2 or later.
    ''' </summary>
    Private m_structVariableHeaters As Object
    ''' <summary>
    ''' The record size is not set here because the layout is known only after InitializeTable reads
    ''' Table_Version.
    ''' </summary>
    Public Sub New()
        ' The table command ID for this table:
        Me.m_intTableCommandID = 166

        Me.enable_send_to = True

    End Sub

    Public Property LowOutputTemperatureDiff() As Single
        Set(value As Single)
            m_structVariableHeaters.Low_Output_Temp_Diff = value
        End Set
        Get
            ' The late-bound field comes back as Object, so CSng converts it to the property type.
            Return CSng(m_structVariableHeaters.Low_Output_Temp_Diff)
        End Get
    End Property

    Public Property HighOutputTemperatureDiff() As Single
        Set(value As Single)
            m_structVariableHeaters.High_Output_Temp_Diff = value
        End Set
        Get
            Return CSng(m_structVariableHeaters.High_Output_Temp_Diff)
        End Get
    End Property

    Public Property DiffAboveHeat() As Single
        Set(value As Single)
            m_structVariableHeaters.Diff_Above_Heat = value
        End Set
        Get
            Return CSng(m_structVariableHeaters.Diff_Above_Heat)
        End Get
    End Property

    Public Property DiffBelowHeat() As Single
        Set(value As Single)
            m_structVariableHeaters.Diff_Below_Heat = value
        End Set
        Get
            Return CSng(m_structVariableHeaters.Diff_Below_Heat)
        End Get
    End Property

    Public Property VarHeatMode() As Byte
        Set(value As Byte)
            m_structVariableHeaters.VarHeatMode = value
        End Set
        Get
            Return CByte(m_structVariableHeaters.VarHeatMode)
        End Get
    End Property

    Public Property ResponseTime() As Short
        Set(value As Short)
            m_structVariableHeaters.ResponseTime = value
        End Set
        Get
            Return CShort(m_structVariableHeaters.ResponseTime)
        End Get
    End Property

    ' Define the variables this table are using:

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Table_Version is read after the base initialization. Every version other than 1 or 2
        ' gets the version 3 layout, as in CopyData.
        Select Case Table_Version
            Case 1
                m_structVariableHeaters = New Sys_VariableHeaters_Struct

            Case 2
                m_structVariableHeaters = New Sys_VariableHeaters_Struct_Ver2

            Case Else
                m_structVariableHeaters = New Sys_VariableHeaters_Struct_Ver3

        End Select

        ' The size follows whichever layout was created, and the table holds exactly one record.
        m_intRecordSize = Utilities.sizeof(m_structVariableHeaters)
        m_intTotalTableDataSize = m_intRecordSize

    End Sub

    ''' <summary>
    ''' Uses the same version cases as InitializeTable, so the fields copied always match the
    ''' structure in m_structVariableHeaters.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            Case Else
                CopyDataVer3(data_direction)

        End Select
    End Sub


    Public Sub CopyDataVer1(data_direction As DataDirection)
        ' The offset starts at 1 and is shared by each call, so the fields follow the structure
        ' order.
        Dim intOffset As Integer = 1
        Try

            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.Low_Output_Temp_Diff, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.High_Output_Temp_Diff, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.VarHeatMode, data_direction, intOffset)


        Catch Exc As Exception
            ' Any conversion error is replaced by a new exception that carries only this text.
            Throw New Exception("In Sys_VariableHeat CopyData")
        End Try
    End Sub
    Public Sub CopyDataVer2(data_direction As DataDirection)
        Dim intOffset As Integer = 1
        Try
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.Low_Output_Temp_Diff, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.High_Output_Temp_Diff, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.ResponseTime, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.VarHeatMode, data_direction, intOffset)


        Catch Exc As Exception
            Throw New Exception("In Sys_VariableHeat CopyData")
        End Try
    End Sub
    Public Sub CopyDataVer3(data_direction As DataDirection)
        ' Four Single fields are followed by ResponseTime; VarHeatMode is not part of this layout.
        Dim intOffset As Integer = 1
        Try
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.Low_Output_Temp_Diff, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.High_Output_Temp_Diff, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.Diff_Above_Heat, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.Diff_Below_Heat, data_direction, intOffset)
            Utilities.ElementConverterA(conv_buf, m_structVariableHeaters.ResponseTime, data_direction, intOffset)
        Catch Exc As Exception
            Throw New Exception("In Sys_VariableHeat CopyData")
        End Try
    End Sub

End Class
