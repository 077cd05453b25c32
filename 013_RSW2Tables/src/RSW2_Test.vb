' Defines RSW2 tables that each exchange one command's data with the conv_buf buffer and show it
' in a grid. Each constructor sets the command ID. CopyData moves fields to or from conv_buf,
' starting at position 1 and in a fixed order, with the layout chosen by Table_Version (and, for
' the 25-relay table, by RSW2 type). SetRowsAndColsNum sizes the grid, and PrepareGridForDisplay
' sets alignment, read-only state and row labels. ConvertDataFromStructureToDataTable then fills
' cells from the fields CopyData loaded. Labels and OFF/ON text are Language keys built from a
' prefix plus a number, and the silo tables keep each cell's last accepted value in help_array.
Imports System
Imports DalnoMex.Utilities

''' <summary>
''' Packs a date as four Byte fields, so each part holds 0 to 255.
''' </summary>
Public Structure Date_Struct
    Dim dd As Byte
    Dim MM As Byte
    Dim yy As Byte
    Dim Day_Of_Week As Byte
End Structure

Public Class TestRelays
    Inherits SolnoLio.cRSW2Table

    ''' <summary>
    ''' A bound of 8 gives nine elements, indices 0 to 8, one per relay; the three arrays are
    ''' parallel, so relay k's function code and state share index k.
    ''' </summary>
    Private Relays_BROILER_Value(8) As Byte
    Private Relays_BREEDER_Func(8) As Byte
    Private Relays_BREEDER_Value(8) As Byte
    Private Const NOF_RSW2_RELAYS As Integer = 9


    Private m_objDgt As DalnoMex.datagridTable

    Public Sub New()
        ' Command ID 46 is shared with TestRelaysBreNew, which lays out 25 relays instead of nine.
        m_intTableCommandID = 46

        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        'copy the data between the structure and te buffer
        Select Case Table_Version
            ' Versions 1 and 2 share one layout; any other version, not only 3, takes the version
            ' 3 layout.
            Case 1, 2
                Call CopyDataVer1(data_direction)
            Case Else '3
                Call CopyDataVer3(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        'copy between the structure and the buffer (convertion is related to the direction)
        Dim k As Byte
        ' The position starts at 1 and is handed to every ElementConverter call in turn, so the
        ' call order alone fixes where each field sits in conv_buf.
        Dim p As Integer = 1

        For k = 0 To 8
            ElementConverter(conv_buf, Relays_BROILER_Value(k), data_direction, p, IsBigEndian)
        Next

    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        'copy between the structure and the buffer (convertion is related to the direction)
        Dim k As Byte
        Dim p As Integer = 1

        For k = 0 To 8
            ElementConverter(conv_buf, Relays_BROILER_Value(k), data_direction, p, IsBigEndian)
        Next
        ' After the nine state bytes come nine interleaved function/state pairs, 27 elements in
        ' all; reordering these calls would misread every relay after the first change.
        For k = 0 To 8
            ElementConverter(conv_buf, Relays_BREEDER_Func(k), data_direction, p, IsBigEndian)
            ElementConverter(conv_buf, Relays_BREEDER_Value(k), data_direction, p, IsBigEndian)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        ' Column 0 holds relay names and column 1 their OFF/ON text; both columns are locked, and
        ' the whole grid is made read-only at the end.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        Select Case Table_Version
            Case 1, 2
                ' Row i looks up key RSW2_Test_Relay plus i + 1, so row 0 reads RSW2_Test_Relay1
                ' and row 8 reads RSW2_Test_Relay9.
                For i = 0 To 8
                    dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay" & i + 1)).ToString
                Next i
            Case Else
                Select Case m_enumRSW2Type

                    Case DalnoMex.RSW2_TYPES.BREEDER_RSW2A

                        For i = 0 To 8
                            dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_Bro" & i + 1)).ToString
                        Next i

                    Case DalnoMex.RSW2_TYPES.LAYER
                        For i = 0 To 8
                            ' LAYER rows are named by each relay's function code, not its
                            ' position: a function byte of 5 on row 2 looks up
                            ' RSW2_Test_Relay_Bre5. The function bytes must already be copied in
                            ' when this runs.
                            dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_Bre" & Relays_BREEDER_Func(i))).ToString
                        Next i
                    Case Else
                        For i = 0 To 8
                            dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_New" & i + 1)).ToString
                        Next i
                End Select

        End Select

        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Nine rows, one per relay, matching indices 0 to 8.
        m_intTableTotalRows = 9
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim k As Byte
        ' The state byte is appended to the key, so 0 gives RSW2_OFF_ON0 and 1 gives RSW2_OFF_ON1;
        ' LAYER shows the breeder state bytes, and every other type shows the broiler ones.
        Select Case m_enumRSW2Type
            Case DalnoMex.RSW2_TYPES.LAYER
                For k = 0 To 8
                    dg_table.AddData(Language.Item("RSW2_OFF_ON" & Relays_BREEDER_Value(k)), k, 1)
                Next
            Case Else
                For k = 0 To 8
                    dg_table.AddData(Language.Item("RSW2_OFF_ON" & Relays_BROILER_Value(k)), k, 1)
                Next
        End Select
    End Sub

End Class
Public Class TestRelaysBreNew
    Inherits SolnoLio.cRSW2Table

    ''' <summary>
    ''' A bound of 24 gives 25 elements, matching NOF_RSW2_RELAYS and the 0 to 24 loops.
    ''' </summary>
    Private Relays_BROILER_Value(24) As Byte
    Private Relays_BREEDER_Func(24) As Byte
    Private Relays_BREEDER_Value(24) As Byte
    Private Const NOF_RSW2_RELAYS As Integer = 25


    Private m_objDgt As DalnoMex.datagridTable

    Public Sub New()
        m_intTableCommandID = 46

        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        'copy the data between the structure and te buffer
        Select Case Table_Version
            ' Versions 1 and 2 copy 25 state bytes into the broiler array, the same layout version
            ' 3 uses for BREEDER_RSW2A.
            Case 1, 2
                Call CopyDataVer1(data_direction)
            Case Else '3
                Call CopyDataVer3(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        'copy between the structure and the buffer (convertion is related to the direction)
        Dim k As Byte
        Dim p As Integer = 1

        For k = 0 To 24
            ElementConverter(conv_buf, Relays_BROILER_Value(k), data_direction, p, IsBigEndian)
        Next

    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        'copy between the structure and the buffer (convertion is related to the direction)
        Dim k As Byte
        Dim p As Integer = 1

        ' The version 3 layout depends on type: BREEDER_RSW2A sends 25 single state bytes into the
        ' broiler array, and any other type sends 25 interleaved function/state pairs, 50
        ' elements.
        Select Case m_enumRSW2Type
            Case DalnoMex.RSW2_TYPES.BREEDER_RSW2A
                For k = 0 To 24
                    ElementConverter(conv_buf, Relays_BROILER_Value(k), data_direction, p, IsBigEndian)
                Next
            Case Else
                For k = 0 To 24
                    ElementConverter(conv_buf, Relays_BREEDER_Func(k), data_direction, p, IsBigEndian)
                    ElementConverter(conv_buf, Relays_BREEDER_Value(k), data_direction, p, IsBigEndian)
                Next
        End Select

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        Select Case Table_Version
            Case 1, 2
                ' The 25 state bytes of versions 1 and 2 are the BREEDER_RSW2A layout, so their
                ' rows take its relay names (RSW2_Test_Relay names only relays 1 to 9).
                For i = 0 To 24
                    dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_Bro" & i + 1)).ToString
                Next i
            Case Else
                Select Case m_enumRSW2Type

                    Case DalnoMex.RSW2_TYPES.BREEDER_RSW2A

                        For i = 0 To 24
                            dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_Bro" & i + 1)).ToString
                        Next i

                    Case DalnoMex.RSW2_TYPES.LAYER
                        For i = 0 To 24
                            ' A row's label follows its function byte, so a relay with function 12
                            ' on row 0 looks up RSW2_Test_Relay_Bre12.
                            dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_Bre" & Relays_BREEDER_Func(i))).ToString
                        Next i
                    Case Else
                        For i = 0 To 24
                            dg_display.Item(i, 0) = (Language.Item("RSW2_Test_Relay_New" & i + 1)).ToString
                        Next i
                End Select

        End Select

        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Rows follow the constant, so all 25 relays get a row.
        m_intTableTotalRows = NOF_RSW2_RELAYS
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim k As Byte
        Select Case m_enumRSW2Type
            Case DalnoMex.RSW2_TYPES.LAYER
                For k = 0 To 24
                    dg_table.AddData(Language.Item("RSW2_OFF_ON" & Relays_BREEDER_Value(k)), k, 1)
                Next
            Case Else
                For k = 0 To 24
                    ' This test mirrors CopyData: versions 1 and 2 and BREEDER_RSW2A fill only the
                    ' broiler array, while other version 3 types fill the breeder array, so each
                    ' branch reads the array that was actually loaded.
                    If Table_Version = 1 OrElse Table_Version = 2 OrElse m_enumRSW2Type = DalnoMex.RSW2_TYPES.BREEDER_RSW2A Then
                        dg_table.AddData(Language.Item("RSW2_OFF_ON" & Relays_BROILER_Value(k)), k, 1)
                    Else
                        dg_table.AddData(Language.Item("RSW2_OFF_ON" & Relays_BREEDER_Value(k)), k, 1)
                    End If
                Next
        End Select
    End Sub

End Class

Public Class TestSilo1
    Inherits SolnoLio.cRSW2Table

    ''' <summary>
    ''' A bound of 1 gives two UInt16 words; both are copied, but only word 0 is shown, while
    ''' TestSilo2 shows word 1 of the same command 40 layout.
    ''' </summary>
    Private RSW2_Test_Silo1(1) As UInt16
    Private m_dgt As DalnoMex.datagridTable


    Public Sub New()
        m_intTableCommandID = 40
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only version 1 is handled; for any other version nothing is copied and the grid keeps
        ' its default formatting.
        If Table_Version = 1 Then
            Call CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        'copy between the structure and the buffer (convertion is related to the direction)
        Dim Index As Integer = 1

        ElementConverter(conv_buf, RSW2_Test_Silo1(0), data_direction, Index, IsBigEndian)
        ElementConverter(conv_buf, RSW2_Test_Silo1(1), data_direction, Index, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' A single cell holds the one displayed word.
        m_intTableTotalColumns = 1
        m_intTableTotalRows = 1
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then Call UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        ' Row 0, column 0 shows word 0.
        dg_table.AddData(RSW2_Test_Silo1(0), 0, 0)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Both limits start at 0 and are handed to CheckMinMaxValue and then to ShowMinMaxMsg, so
        ' the message quotes whatever range that check leaves in them.
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        'check if its a minus value (or a non numeric value, for that matter...)
        If Not (CheckMinus(value)) Or Not (IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'check for value range (if exists)
        If Not CheckMinMaxValue(value, min_value, max_value) Then
            ShowMinMaxMsg(Language.Item("RSW2_Msg0"), min_value, max_value)

            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Only a value that passes both checks becomes the new value to revert to.
        help_array(row_num, col_num) = value
    End Sub


End Class

Public Class TestSilo2
    Inherits SolnoLio.cRSW2Table

    ''' <summary>
    ''' This is the same two-word layout as TestSilo1; this table shows word 1.
    ''' </summary>
    Private RSW2_Test_Silo2(1) As UInt16
    Private m_dgt As DalnoMex.datagridTable


    Public Sub New()
        m_intTableCommandID = 40
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            Call CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        'copy between the structure and the buffer (convertion is related to the direction)
        Dim Index As Integer = 1

        ElementConverter(conv_buf, RSW2_Test_Silo2(0), data_direction, Index, IsBigEndian)
        ElementConverter(conv_buf, RSW2_Test_Silo2(1), data_direction, Index, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 1
        m_intTableTotalRows = 1
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then Call UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        ' Shows word 1, the second UInt16 in the buffer.
        dg_table.AddData(RSW2_Test_Silo2(1), 0, 0)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        'check if its a minus value (or a non numeric value, for that matter...)
        If Not (CheckMinus(value)) Or Not (IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'check for value range (if exists)
        If Not CheckMinMaxValue(value, min_value, max_value) Then
            ShowMinMaxMsg(Language.Item("RSW2_Msg0"), min_value, max_value)

            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        help_array(row_num, col_num) = value
    End Sub


End Class

Public Class TestDisplayVersion
    Inherits SolnoLio.cRSW2Table

    ''' <summary>
    ''' Seven version bytes are read from position 1, but only bytes 2, 3 and 4 are shown.
    ''' </summary>
    Private cVersion(6) As Byte

    Public Sub New()
        ' Command ID 1, with no Table_Version branch, so every version reads the same seven bytes.
        m_intTableCommandID = 1
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim k As Integer
        Dim Index As Integer = 1

        For k = 0 To 6
            ElementConverter(conv_buf, cVersion(k), data_direction, Index, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Only column 1, the formatted version, is centred.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' The row 0 label comes from LangCollection rather than Language.
        dg_table.Item(0, 0) = LangCollection.Item("RSW2_Version0")
        ' Example: bytes 4, 3, 2 (major, minor, revision) = 7, 2, 5 give "7.02r05". The "00" format
        ' pads to two digits; values over 99 show three.
        dg_table.Item(0, 1) = CStr(cVersion(4)) & "." & Format(cVersion(3), "00") & "r" & Format(cVersion(2), "00")
    End Sub

End Class
