' Holds controller tables that move one command's data between the raw buffer conv_buf, a
' structure and a grid. CopyData goes through the fields in a fixed order with one running index,
' and the data_direction it gets decides whether that index reads or writes. SetRowsAndColsNum
' sets the grid size, PrepareGridForDisplay sets headers and alignment, and
' ConvertDataFromStructureToDataTable fills cells from the structure. ControlFeedTime also writes
' edited cells back through UpdateStruct. Table_Version picks the layout used by each of these
' steps, and VersionsDisplay shows data held by a TestVersion instance that it receives as a
' related object.
Imports System.Runtime.InteropServices
Imports SolnoLio
Imports DalnoMex
''' <summary>
''' Shows two digital input bytes, each as a localized text, in a single read-only row.
''' </summary>
Public Class TestDigitalInput
    Inherits cRFS6Table
    Private DigitalInput As TestDigital_Input_Struct
    Private m_dgt As DataGridTable

    Public Sub New()
        ' Initialize must run before CopyData, because the converter calls index into
        ' Digital_Input, which stays Nothing until it is redimensioned.
        DigitalInput.Initialize()
        m_intTableCommandID = 19
        m_boolRefreshTable = True
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 has a layout, so for any other version the structure is left as it was.
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The same index is passed to each call, so the position carries from one field to the
        ' next, and the call order is the buffer order: input 0 comes first, then input 1.
        Dim index As Integer = 1
        ElementConverter(conv_buf, DigitalInput.Digital_Input(0), data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, DigitalInput.Digital_Input(1), data_direction, index, IsBigEndian)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DataGridDisplay) As Boolean
        ' Versions other than 1 report success without touching the grid.
        If Table_Version = 1 Then Return DisplayDataGridVer1(dg_display) Else Return True
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DataGridDisplay) As Boolean
        For i As Integer = 0 To m_intTableTotalColumns - 1
            ' Column i takes its header from the key "RFS_Digital_Input_Col" plus i, so the two
            ' columns use "...Col0" and "...Col1".
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("RFS_Digital_Input_Col" & i).ToString
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DataGridTable)
        If Table_Version = 1 Then UpdateDataGridVer1(dg_table)
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DataGridTable)
        ' The byte value becomes part of the lookup key: a value of 1 looks up "RFS_OP_CL1", and
        ' the text goes to row 0, column 0.
        dg_table.AddData(Language("RFS_OP_CL" & DigitalInput.Digital_Input(0)), 0, 0)
        dg_table.AddData(Language("RFS_OP_CL" & DigitalInput.Digital_Input(1)), 0, 1)
    End Sub
    Structure TestDigital_Input_Struct
        Public Digital_Input() As Byte

        Public Sub Initialize()
            ' ReDim with an upper bound of 2 makes three slots, indexes 0 to 2, and CopyDataVer1
            ' uses slots 0 and 1.
            ReDim Digital_Input(2)
        End Sub
    End Structure
End Class
''' <summary>
''' Holds the communication version and the software version, each as a packed number, and splits
''' them into parts for display.
''' </summary>
Public Class TestVersion
    Inherits cRFS6Table
    Public Sub New()
        m_intTableCommandID = 1
    End Sub
    Private ver1 As TestVersion1_Struct ' Get version and data
    Public ReadOnly Property VerCommMinor() As Byte
        Get
            ' The low byte is the minor part. With com = &H0312, minor is &H12 = 18.
            Return ver1.com And &HFF
        End Get
    End Property
    Public ReadOnly Property VerCommMajor() As Byte
        Get
            ' The high byte with its top bit masked off is the major part. &H0312 gives 3, and
            ' &H8203 also drops bit 15, giving 2.
            Return (ver1.com >> 8) And &H7F
        End Get
    End Property
    Public ReadOnly Property VerCommRevision() As Byte
        Get
            ' No revision is packed into com, so this is always 0.
            Return 0
        End Get
    End Property
    Public ReadOnly Property VerSoftRevision() As Byte
        Get
            ' software packs three bytes: revision in the lowest byte, minor in the next, major in
            ' the third. &H010203 gives revision 3.
            Return ver1.software And &HFF
        End Get
    End Property
    Public ReadOnly Property VerSoftMinor() As Byte
        Get
            Return (ver1.software >> 8) And &HFF
        End Get
    End Property
    Public ReadOnly Property VerSoftMajor() As Byte
        Get
            Return (ver1.software >> 16) And &HFF
        End Get
    End Property


    ''' <summary>
    ''' Stores Primery as the controller ID before reading. ReDim with upper bound
    ''' m_intTotalTableDataSize makes indexes 0 to that size, which fits CopyData starting its
    ''' fields at position 1.
    ''' </summary>
    Public Function ReadDataAndControlType(ByVal Primery As Byte, ByVal offset As Short) As Boolean
        m_intControllerID = Primery
        ReDim conv_buf(m_intTotalTableDataSize)
        Return ReadData(conv_buf, Primery, m_intTableCommandID, m_intTotalTableDataSize, offset, Table_Version)
    End Function


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' com is converted first and software second, and this order must match the buffer layout.
        ElementConverter(conv_buf, ver1.com, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, ver1.software, data_direction, index, IsBigEndian)

    End Sub

    Public Function DisplayCommVersion() As String
        ' Minor is padded to two digits, so major 3 and minor 5 show as "3.05".
        Return VerCommMajor & "." & String.Format("{0:00}", VerCommMinor)
    End Function

    Public Function DisplaySoftVersion() As String
        ' For software &H010203 this gives "1.02  r03", with two spaces before the r.
        Return VerSoftMajor & "." & String.Format("{0:00}", VerSoftMinor) & "  r" & String.Format("{0:00}", VerSoftRevision)
    End Function
End Class

''' <summary>
''' A one-row, two-column grid with no headers: a localized label in column 0 and the software
''' version from a shared TestVersion in column 1.
''' </summary>
Public Class VersionsDisplay : Inherits cRFS6Table
    Private m_objTestVersion As TestVersion
    Public Sub New()
        m_intTableCommandID = 1
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Looks for an object whose runtime type name is exactly "TestVersion". If there are
        ' several, the last one wins; if there is none, m_objTestVersion stays Nothing and the
        ' display methods fail when they use it.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "TestVersion"
                    m_objTestVersion = _RelatedObjects(i)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Nothing is read for this table itself; its values come from the TestVersion object, which
    ''' does its own reading.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As System.UInt16) As Boolean
        Return True
    End Function
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DataGridDisplay) As Boolean

        dg_display.TheDataGrid.ReadOnly = True

        ' Only column 1, the version text, is centered; column 0 keeps its default alignment.
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        ' The label text is written straight into display cell (0, 0) from the TestVersion
        ' object's language collection, not through the data table.
        dg_display(0, 0) = m_objTestVersion.LangCollection("RFS6_Version0")

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DataGridTable)
        Dim RmtAddress As Short = 0
        Dim FeederNo As Short = 0

        ' Column 1 shows the formatted software version, for example "1.02  r03".
        dg_table.AddData(m_objTestVersion.DisplaySoftVersion, 0, 1)

    End Sub

End Class

''' <summary>
''' Holds the controller's main status screen: alarms, mode, stage, relays, sensors and feed
''' weights. Its properties turn the raw values into localized text or display numbers.
''' </summary>
Public Class MainScreen : Inherits cEmptyTable
    Private main_screen As MainScreen_Struct
    Public Sub New()
        ' Creates the alarm object and the relay array before any CopyData, because CopyDataVer1
        ' writes into both.
        main_screen.Initialize()
        m_intTableCommandID = 21
    End Sub
    Public Structure MainScreen_Struct
        Public Net_Alarm As cNetAlarm
        Public Mode As Byte
        Public Stage As Byte
        Public Relays() As Byte
        Public Hopper_Sensor As Byte
        Public Yellow_Tank As Byte
        Public Silo_Qty As Single
        Public Feed_Supply As Single
        Public Target_Feed As UInteger
        Public Feed_Weight As UInteger

        Public Sub Initialize()
            Net_Alarm = New cNetAlarm
            ' An upper bound of 9 gives ten relay slots, 0 to 9, which matches the loop in
            ' CopyDataVer1.
            ReDim Relays(9)
        End Sub
    End Structure
    ''' <summary>
    ''' The members count up from 0, so Initial is 0 and Emptying is 8.
    ''' </summary>
    Public Enum StageCodes As Integer
        Initial
        Valve_Off
        Stability1
        Check_OV
        Filling
        Stability2
        SaveData
        Digital_In
        Emptying
    End Enum
    Public ReadOnly Property Net_Alarm() As cNetAlarm
        Get
            Return Me.main_screen.Net_Alarm
        End Get
    End Property
    Public ReadOnly Property Mode() As String
        Get
            ' The mode byte is appended to the key, so mode 2 looks up "RFS_Mode2".
            Return Language("RFS_Mode" & main_screen.Mode)
        End Get
    End Property
    Public ReadOnly Property Stage() As String
        Get
            ' The stage byte is appended to the key, so stage 4 looks up "RFS_ENUM_Stage4".
            Return Language("RFS_ENUM_Stage" & main_screen.Stage)
        End Get
    End Property
    Public ReadOnly Property Hopper_Sensor() As String
        Get
            Return Language("RFS_OP_CL" & main_screen.Hopper_Sensor)
        End Get
    End Property
    Public ReadOnly Property Yellow_Tank() As String
        Get
            Return Language("RFS_OP_CL" & main_screen.Yellow_Tank)
        End Get
    End Property
    Public ReadOnly Property Silo_Qty() As Single
        Get
            Return main_screen.Silo_Qty
        End Get
    End Property
    Public ReadOnly Property Feed_Supply() As Single
        Get
            ' The weight is converted for viewing, rounded to 0 decimals, and then Fix cuts off
            ' any fraction toward zero.
            Return Fix(RoundNumber(WeightToViewNoFormat(main_screen.Feed_Supply), 0))
        End Get
    End Property
    Public ReadOnly Property Target_Feed() As UInteger
        Get
            Return RoundNumber(main_screen.Target_Feed, 0)
        End Get
    End Property
    Public ReadOnly Property Feed_Weight() As UInteger
        Get
            Return String.Format("{0:0.0}", main_screen.Feed_Weight)
        End Get
    End Property
    Public ReadOnly Property Relays1() As String
        Get
            ' Relays1 reads slot 1, Relays2 reads slot 3 and Relays3 reads slot 5. A value of 1
            ' looks up "RFS6_OFF_ON1".
            Return Language("RFS6_OFF_ON" & main_screen.Relays(1))
        End Get
    End Property
    Public ReadOnly Property Relays2() As String
        Get
            Return Language("RFS6_OFF_ON" & main_screen.Relays(3))
        End Get
    End Property
    Public ReadOnly Property Relays3() As String
        Get
            Return Language("RFS6_OFF_ON" & main_screen.Relays(5))
        End Get
    End Property
    ''' <summary>
    ''' cControl_RFS6's main screen read: reads the whole table and answers in
    ''' Communication.ProtocolError values, 0 when the read succeeded, else the message assembly's
    ''' last Nack.
    ''' </summary>
    Public Overloads Function ReadData(ByVal Primary As Byte, ByVal ReloadProtocolConfig As Boolean) As Integer
        ' The 0US literal picks the overload that takes a UInt16 offset, so the whole table is
        ' read from offset 0 and not by this method calling itself.
        If ReadData(Primary, 0US) Then Return 0
        ' On failure, the result is the protocol error that the message assembly reports after the
        ' failed read.
        Return m_objTableInitSet.CommunicationMessageAssembly.GetProtocolError()
    End Function
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 has a layout; for other versions the structure keeps its old values.
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' The alarm part is handled first, using the same index, so Mode starts wherever the alarm
        ' part leaves that index.
        GetAlarmsPart(index, main_screen.Net_Alarm)
        ElementConverter(conv_buf, main_screen.Mode, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Stage, data_direction, index, IsBigEndian)
        ' All ten relay bytes are converted in slot order, including the slots that no property
        ' reads.
        For i As Integer = 0 To 9
            ElementConverter(conv_buf, main_screen.Relays(i), data_direction, index, IsBigEndian)
        Next
        ElementConverter(conv_buf, main_screen.Hopper_Sensor, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Yellow_Tank, data_direction, index, IsBigEndian)
        ' The two Single values and then the two UInteger values come last, in declaration order.
        ElementConverter(conv_buf, main_screen.Silo_Qty, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Feed_Supply, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Target_Feed, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, main_screen.Feed_Weight, data_direction, index, IsBigEndian)

    End Sub

End Class

''' <summary>
''' Holds a unit byte, a type and a line count from command 33, and exposes each through a property.
''' </summary>
Public Class ReciveOnce : Inherits cRFS6Table
    Private m_structReceiveOnce As ReciveOnce_Struct
    Public Sub New()
        m_intTableCommandID = 33
    End Sub
    Public ReadOnly Property Type() As Byte
        Get
            ' Type is stored as UInt16. A value above 255 makes this conversion throw an
            ' OverflowException.
            Return CType(m_structReceiveOnce.Type, Byte)
        End Get
    End Property
    Public ReadOnly Property Lines() As Byte
        Get
            Return m_structReceiveOnce.Lines
        End Get
    End Property
    Public ReadOnly Property Unit() As Byte
        Get
            Return m_structReceiveOnce.Unit
        End Get
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' The buffer order is Unit, Type, Lines, which is not the order the fields are declared in
        ' the structure.
        ElementConverter(conv_buf, m_structReceiveOnce.Unit, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structReceiveOnce.Type, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structReceiveOnce.Lines, data_direction, index, IsBigEndian)

    End Sub
    Public Structure ReciveOnce_Struct
        Public Unit As Byte
        Public Type As UInt16
        Public Lines As Byte
    End Structure
End Class

''' <summary>
''' Edits feed time windows: each row holds a start time, an end time and hopper values. It reads
''' and writes them in one of two buffer layouts chosen by Table_Version.
''' </summary>
Public Class ControlFeedTime : Inherits cRFS6Table
    Private Const FEED_ROWS = 5
    Private Const NEW_FEED_ROWS = 10
    Private m_dgt As DataGridTable
    Private m_objfeed As Struct_By_Rows
    Public Sub New()
        m_intTableCommandID = 9
        ' Marks the table as one that can be sent back to the controller, in addition to being
        ' read.
        enable_send_to = True
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim buf_rows As Byte = 0
        ' Table_Version is read after the base initialization. Version 1 gets 5 rows, and every
        ' other version gets 10.
        If Table_Version = 1 Then buf_rows = FEED_ROWS Else buf_rows = NEW_FEED_ROWS
        m_objfeed = New Struct_By_Rows(buf_rows)
    End Sub
    Structure FeedTime_Struct
        Dim FromTime As Short
        Dim ToTime As Short
        Dim Hopper() As Short
        Public Sub Init()
            ' An upper bound of 3 gives four hopper slots, 0 to 3. Version 1 uses only slot 0.
            ReDim Hopper(3)
        End Sub
    End Structure
    Private Class Struct_By_Rows
        Public m_structFeedTime() As FeedTime_Struct
        Public Sub New(NOF_FEED_ROW As Integer)
            ' NOF_FEED_ROW rows, indexes 0 to NOF_FEED_ROW - 1, and each row's Init creates its
            ' hopper array.
            ReDim m_structFeedTime(NOF_FEED_ROW - 1)
            For i As Integer = 0 To NOF_FEED_ROW - 1
                m_structFeedTime(i).Init()
            Next
        End Sub
    End Class
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Versions other than 1 and 2 are left unconverted.
        If Table_Version = 1 Then CopyDataVer1(data_direction) Else If Table_Version = 2 Then CopyDataVer2(data_direction)
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' Version 1 has 5 rows of three Shorts each: from, to and hopper 0. That makes 15 values
        ' in row order.
        For j As Integer = 0 To FEED_ROWS - 1
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).FromTime, data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).ToTime, data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).Hopper(0), data_direction, index, IsBigEndian)
        Next
    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim index As Integer = 1

        ' Version 2 has 10 rows of six Shorts each: from, to and four hoppers. That makes 60
        ' values, and all four hoppers are included whatever the line count.
        For j As Integer = 0 To NEW_FEED_ROWS - 1
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).FromTime, data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).ToTime, data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).Hopper(0), data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).Hopper(1), data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).Hopper(2), data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_objfeed.m_structFeedTime(j).Hopper(3), data_direction, index, IsBigEndian)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DataGridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        ElseIf Table_Version = 2 Then
            ' In version 2, a single-line controller uses the version 1 headers, because its grid
            ' has the same four columns.
            If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then Return DisplayDataGridVer1(dg_display) Else Return DisplayDataGridVer2(dg_display)
        Else
            Return True
        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DataGridDisplay) As Boolean
        ' Column 0 holds the row number and gets an empty header.
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        For i As Integer = 1 To m_intTableTotalColumns - 1
            ' Data column i uses key index i - 1, so column 1 takes "RFS_FeedTime_Col0".
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("RFS_FeedTime_Col" & i - 1).ToString
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next

        Return True
    End Function
    Private Function DisplayDataGridVer2(ByRef dg_display As DataGridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        For i As Integer = 1 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("RFS_FeedTime_Col_New" & i - 1).ToString
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 4
            m_intTableTotalRows = FEED_ROWS
        ElseIf Table_Version = 2 Then
            ' In version 2 with several lines, there are three fixed columns plus one per line.
            ' With 3 lines that is 6 columns.
            If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then m_intTableTotalColumns = 4 Else m_intTableTotalColumns = 3 + Me.m_ByteRFS6LineQty
            m_intTableTotalRows = NEW_FEED_ROWS
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DataGridTable)

        If Table_Version = 1 Then UpdateDataGridVer1(dg_table) Else If Table_Version = 2 Then UpdateDataGridVer2(dg_table)
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DataGridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Rows are shown numbered from 1, while the structure rows are indexed from 0.
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(FromNumToTime(m_objfeed.m_structFeedTime(i).FromTime), i, 1)
            dg_table.AddData(FromNumToTime(m_objfeed.m_structFeedTime(i).ToTime), i, 2)
            dg_table.AddData(m_objfeed.m_structFeedTime(i).Hopper(0), i, 3)
        Next
        ' Called once the data is filled in, so the helper array reflects the values just shown.
        UpdateHelpArray(dg_table)
    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As DataGridTable)
        If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
            For i As Integer = 0 To m_intTableTotalRows - 1
                dg_table.AddData(i + 1, i, 0)
                dg_table.AddData(FromNumToTime(m_objfeed.m_structFeedTime(i).FromTime), i, 1)
                dg_table.AddData(FromNumToTime(m_objfeed.m_structFeedTime(i).ToTime), i, 2)
                dg_table.AddData(m_objfeed.m_structFeedTime(i).Hopper(0), i, 3)
            Next
        Else
            For i As Integer = 0 To m_intTableTotalRows - 1
                dg_table.AddData(i + 1, i, 0)
                dg_table.AddData(FromNumToTime(m_objfeed.m_structFeedTime(i).FromTime), i, 1)
                dg_table.AddData(FromNumToTime(m_objfeed.m_structFeedTime(i).ToTime), i, 2)
                ' Hopper c goes to column 3 + c. Hopper has four slots, so this relies on the line
                ' quantity being at most four.
                For c As Integer = 0 To m_ByteRFS6LineQty - 1
                    dg_table.AddData(m_objfeed.m_structFeedTime(i).Hopper(c), i, 3 + c)
                Next
            Next
        End If
        UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DataGridTable, ByRef dg_display As DataGridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Goes the opposite way from ConvertDataFromStructureToDataTable: cells are read back into
        ' the structure, and CopyData can then write it to the buffer.
        If Table_Version = 1 Then UpdateStructVer1(dg_table, dg_display) Else If Table_Version = 2 Then UpdateStructVer2(dg_table, dg_display)
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DataGridTable, ByVal dg_display As DataGridDisplay)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Times are turned back into numbers from the cell text. The row number in column 0 is
            ' not read.
            m_objfeed.m_structFeedTime(i).FromTime = FromTimeToNum(dg_table(i, 1))
            m_objfeed.m_structFeedTime(i).ToTime = FromTimeToNum(dg_table(i, 2))
            ' A cell that cannot be converted to Short makes CType throw.
            m_objfeed.m_structFeedTime(i).Hopper(0) = CType(dg_table(i, 3), Short)
        Next
    End Sub
    Private Sub UpdateStructVer2(ByVal dg_table As DataGridTable, ByVal dg_display As DataGridDisplay)

        If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
            For i As Integer = 0 To m_intTableTotalRows - 1
                m_objfeed.m_structFeedTime(i).FromTime = FromTimeToNum(dg_table(i, 1))
                m_objfeed.m_structFeedTime(i).ToTime = FromTimeToNum(dg_table(i, 2))
                m_objfeed.m_structFeedTime(i).Hopper(0) = CType(dg_table(i, 3), Short)
            Next
        Else
            For i As Integer = 0 To m_intTableTotalRows - 1
                m_objfeed.m_structFeedTime(i).FromTime = FromTimeToNum(dg_table(i, 1))
                m_objfeed.m_structFeedTime(i).ToTime = FromTimeToNum(dg_table(i, 2))
                ' Only the hoppers for the configured lines are updated; the other slots keep the
                ' values they had.
                For c As Integer = 0 To m_ByteRFS6LineQty - 1
                    m_objfeed.m_structFeedTime(i).Hopper(c) = CType(dg_table(i, 3 + c), Short)
                Next
            Next
        End If
    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DataGridTable)

        ' Versions below 1 skip validation, and every other version uses the version 1 rules.
        If Table_Version < 1 Then Exit Sub
        ValueValidationVer1(row_num, col_num, dg_table)
    End Sub
End Class
