Imports DalnoMex
Imports System.Windows.Forms
Imports System.Drawing
Imports Ralsator

Public Class SpeedFanLevels

    Inherits cPlatinumProTable
    ''' <summary>
    ''' Per-fan store for the 30 speed levels, holding a speed value and a cycle state for each
    ''' level, both keyed by level numbers 1 to 30.
    ''' </summary>
    Private Class FanData

        ''' <summary>
        ''' Starts empty: a level has no speed value until AddSpeedValue or UpateSpeedValue stores
        ''' one, and GetSpeedValue on such a level raises KeyNotFoundException.
        ''' </summary>
        Private FanSpeedValues As New Dictionary(Of Byte, Byte)
        ''' <summary>
        ''' Unlike the speed values, every level 1 to 30 has a cycle state from construction, so
        ''' GetCycleState works on a new object; 1 means active and FAN_OFF (0) means off.
        ''' </summary>
        Private FanCycleStates As New Dictionary(Of Byte, Byte)
        Public Sub New()

            ' ברירת מחדל לכל מדרגות מהירות
            For i As Byte = 1 To 30

                ' מחזור פעיל
                FanCycleStates.Add(i, 1)

            Next

        End Sub

        ''' <summary>
        ''' Dictionary.Add raises ArgumentException if the level already has a value, so this suits
        ''' only the first fill of a new FanData during receive.
        ''' </summary>
        Public Sub AddSpeedValue(ByVal LevelNumber As Byte, ByVal SpeedValue As Byte)

            FanSpeedValues.Add(LevelNumber, SpeedValue)

        End Sub

        ''' <summary>
        ''' Remove then Add replaces the value whether or not the level was already present, because
        ''' Remove on a missing key does nothing.
        ''' </summary>
        Public Sub UpateSpeedValue(ByVal LevelNumber As Byte, ByVal SpeedValue As Byte)

            FanSpeedValues.Remove(LevelNumber)
            FanSpeedValues.Add(LevelNumber, SpeedValue)

        End Sub

        ''' <summary>
        ''' Same remove-then-add replacement as UpateSpeedValue, which overwrites the default state
        ''' of 1 set in the constructor.
        ''' </summary>
        Public Sub UpdateCycleState(ByVal LevelNumber As Byte, ByVal CycleState As Byte)

            FanCycleStates.Remove(LevelNumber)
            FanCycleStates.Add(LevelNumber, CycleState)

        End Sub

        Public Function GetSpeedValue(ByVal LevelNumber As Byte) As Byte

            Return FanSpeedValues.Item(LevelNumber)

        End Function

        Public Function GetCycleState(ByVal LevelNumber As Byte) As Byte

            Return FanCycleStates.Item(LevelNumber)

        End Function

    End Class

    ''' <summary>
    ''' One header per received fan whose code is nonzero; its Count is also how many columns
    ''' CopyDataForReceive added to m_intTableTotalColumns.
    ''' </summary>
    Private m_listStrColumnsHeaders As New List(Of String)

    ' Total number of speed fans in cards by group
    Private m_intTotalSpeedFan As Byte
    Private m_intTotalSpeedFanAnalogOut As Integer
    Private m_intTotalSpeedFanVirtualCard As Integer
    ''' <summary>
    ''' Keyed by the 1-based position of the fan in the received buffer, while the transmit, display
    ''' and table methods read it by position through Values or Keys.
    ''' </summary>
    Private m_listObjFansData As New Dictionary(Of Integer, FanData)
    ''' <summary>
    ''' Holds one pressure string per speed level, and is filled only when a THREE_D_TUNNEL_FAN card
    ''' exists; CopyDataForTransmit reads indexes 0 to 29, so it must then hold 30 entries.
    ''' </summary>
    Private m_listPressureList As New List(Of String)
    ''' <summary>
    ''' The controller exchanges each pressure as a byte index into this array; for example byte 1
    ''' is read as "0.10", and "0.10" is written back as 1.
    ''' </summary>
    Private m_strFanPressEnum As String()
    Private Const FAN_OFF As Byte = 0

    ''' <summary>
    ''' Fan codes in received order; CopyDataForTransmit writes them back in the same order, one
    ''' before each fan's levels.
    ''' </summary>
    Private m_listObjFansCode As New List(Of UInt32)

    ''' <summary>
    ''' Both properties return the live lists, so changes made by a caller are what
    ''' CopyDataForTransmit later sends.
    ''' </summary>
    Public ReadOnly Property PressureList As List(Of String)
        Get
            Return m_listPressureList
        End Get
    End Property

    Public ReadOnly Property FansCodeList As List(Of UInt32)
        Get
            Return m_listObjFansCode
        End Get
    End Property

    Public Sub New()

        m_intTableCommandID = 68
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolShowVentPanel = False
        m_boolReadTableSizeFromController = True
        ' Counts only the level column here; InitializeTable and CopyDataForReceive add the
        ' pressure column and the fan columns.
        m_intTableTotalColumns = 1
        m_strFanPressEnum = New String() {"0.05", "0.10", "0.15"}

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The table version picks the record size and which device groups make up
        ' m_intTotalSpeedFan, the number of fan blocks read and written.
        Select Case Table_Version

            ' גרסה 1 
            Case 1 ' V10.19

                ' טבלה 68 (שזהה ואותו שם של ControllerTables.xml
                ' כמו טבלה 56 רק לזהות נפרדת- לפי גרסה)

                m_intRecordSize = 34
                ' Version 1 counts only virtual VariableSpeedFan devices.
                m_intTotalSpeedFan = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("VariableSpeedFan", TypeOfIO.Virtual)

            ' גרסה 2
            Case 2 ' V10.28

                ' טבלה 68 (שזהה ואותו שם של ControllerTables.xml
                ' כמו טבלה 56 רק לזהות נפרדת- לפי גרסה)

                m_intRecordSize = 64
                ' Version 2 counts tunnel and exhaust fans on analog output cards.
                m_intTotalSpeedFanAnalogOut = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.ANALOG_OUT) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.ANALOG_OUT)
                m_intTotalSpeedFan = m_intTotalSpeedFanAnalogOut

            Case 3 ' V10.54

                ' גודל – 2 מזהה טבלה, 
                ' 2 מספר מכווני מהירות – סה-כ 4 בתים
                ' רכיב טבלה 30 מדרגות * 3 בתים (מחזור,מכוון" ולחץ)=90    
                m_intRecordSize = 94
                m_intTotalSpeedFanAnalogOut = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.ANALOG_OUT) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.ANALOG_OUT)
                m_intTotalSpeedFanVirtualCard = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("TunnelFan", CARD_KIND.THREE_D_TUNNEL_FAN) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("ExhaustFan", CARD_KIND.THREE_D_TUNNEL_FAN)

                ' The pressure column is added once here; CopyDataForReceive subtracts only its
                ' own header count, so this column survives repeated receives.
                If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                    m_intTableTotalColumns += 1
                End If
                ' For example 3 analog-out fans and 2 on the 3D tunnel card give 5 fan blocks.
                m_intTotalSpeedFan = m_intTotalSpeedFanAnalogOut + m_intTotalSpeedFanVirtualCard

        End Select

    End Sub

    Protected Overrides Sub CopyDataForReceive()

        Dim intGenericIndex As Integer = 1

        Dim intFanNumber As UInt32                      ' 3 bytes
        Dim intFanSpeedLevel As Byte                    ' byt

        Dim objFanData As FanData

        Dim strFanPres As Byte

        Try

            ' Removes the fan columns added by the previous receive before recounting them, so
            ' repeated receives don't pile up columns; with 3 fans of which one has code 0 and a
            ' 3D card, the total becomes 1 + 1 + 2 = 4.
            m_intTableTotalColumns -= m_listStrColumnsHeaders.Count
            m_listStrColumnsHeaders.Clear()
            m_listObjFansData.Clear()
            m_listPressureList.Clear()
            m_listObjFansCode.Clear()

            ' Buffer layout, read in this order through the shared intGenericIndex: 30 pressure
            ' bytes (version 3 with a 3D card only), then for each fan its code, 30 speed bytes
            ' and, from version 2, 30 cycle bytes.
            If m_enumTableVersion >= TableVersion.Ver_3 Then

                If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                    For i As Integer = 1 To 30

                        ElementConverterA(conv_buf, strFanPres, DalnoMex.DataDirection.FromBufToData, intGenericIndex)
                        ' A byte outside 0 to 2 has no entry in the array and raises
                        ' IndexOutOfRangeException, which the Catch rethrows.
                        m_listPressureList.Add(m_strFanPressEnum(strFanPres))

                    Next

                End If

            End If

            For i As Integer = 1 To m_intTotalSpeedFan

                ' מזהה מכוון מהירות
                ElementConverterA(conv_buf, intFanNumber, DalnoMex.DataDirection.FromBufToData, intGenericIndex)

                ' Kept even when the code is 0, so the code list and the data dictionary stay the
                ' same length and order for transmit.
                m_listObjFansCode.Add(intFanNumber)

                ' בנית אובייקט מכוון מהירות
                objFanData = New FanData

                ' מדרגות מהירות 1 - 30
                For i1 As Integer = 1 To 30

                    ' מדרגת מהירות
                    ElementConverterA(conv_buf, intFanSpeedLevel, DalnoMex.DataDirection.FromBufToData, intGenericIndex)

                    ' הספת מדרגת מהירות
                    objFanData.AddSpeedValue(CByte(i1), intFanSpeedLevel)


                Next

                ' Version 1 buffers carry no cycle bytes, so those fans keep the constructor
                ' default of 1 (active) for every level.
                If m_enumTableVersion >= TableVersion.Ver_2 Then

                    ' מחזור מדרגות 1 - 30
                    For i1 As Integer = 1 To 30

                        ElementConverterA(conv_buf, intFanSpeedLevel, DalnoMex.DataDirection.FromBufToData, intGenericIndex)

                        objFanData.UpdateCycleState(CByte(i1), intFanSpeedLevel)


                    Next

                End If

                ' האם רכיב בקר לוגי או פיזיקאלי
                If intFanNumber > 0 Then

                    ' הוספת כותרת שורה
                    m_listStrColumnsHeaders.Add(m_objDevicesGroupsManager.GroupNameForDisplay(intFanNumber) & " - " & m_objDevicesGroupsManager.DeviceNumber(intFanNumber).ToString)
                    ' A fan with code 0 gets no header and no column, but its data is still stored
                    ' below.
                    m_intTableTotalColumns += 1


                End If

                ' הוספה למערך רכיבים
                m_listObjFansData.Add(i, objFanData)

            Next

        Catch ex As Exception

            Throw

        End Try

    End Sub

    Protected Overrides Sub CopyDataForTransmit()

        Dim intGenericIndex As Integer = 1

        Dim objFanData As New FanData

        Try

            ' Must mirror the receive layout exactly, including the pressure block and the version
            ' checks, or the controller would read the bytes at the wrong positions.
            If m_enumTableVersion >= TableVersion.Ver_3 AndAlso m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                For i As Integer = 0 To 29

                    ' A string not found in m_strFanPressEnum gives -1, which the implicit
                    ' conversion to Byte rejects with an OverflowException that the Catch
                    ' rethrows.
                    Dim strFanPress As Byte = Array.IndexOf(m_strFanPressEnum, m_listPressureList.Item(i))

                    ElementConverterA(conv_buf, strFanPress, DalnoMex.DataDirection.FromDataToBuf, intGenericIndex)

                Next

            End If

            ' Fans are taken by position, pairing the nth code with the nth data object as they
            ' were received.
            For intDevice As Integer = 1 To m_intTotalSpeedFan

                ' קריאת מאפייני רכיב מהרשימה
                objFanData = m_listObjFansData.Values(intDevice - 1)

                ' מספר רכיב
                ElementConverterA(conv_buf, m_listObjFansCode(intDevice - 1), DalnoMex.DataDirection.FromDataToBuf, intGenericIndex)

                ' מדרגות מהירות 1 - 30 הספה למשדר
                For i As Integer = 1 To 30
                    ElementConverterA(conv_buf, objFanData.GetSpeedValue(i), DalnoMex.DataDirection.FromDataToBuf, intGenericIndex)
                Next

                If m_enumTableVersion >= TableVersion.Ver_2 Then

                    ' מחזור מדרגות 1 - 30 הספה למשדר
                    For i As Integer = 1 To 30
                        ElementConverterA(conv_buf, objFanData.GetCycleState(i), DalnoMex.DataDirection.FromDataToBuf, intGenericIndex)
                    Next


                End If

            Next

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Column 0 holds the level, column 1 the pressure when a 3D card exists, and the fan columns
    ''' follow; the grid is hidden while it is set up, and any exception leaves the method returning
    ''' False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim intCol As Integer
        Dim intRowIndex As Integer
        Dim intColIndex As Integer
        Dim intFanColumn As Integer

        Dim objColumn As FanData = New FanData

        Try

            ' מספר עמודות רכיבים + כותרת שורה

            ' אתחול משתנה למספור עמודות 
            intColIndex = 0

            ' The grid stays hidden until all the setup below is done, and on an exception it is
            ' left hidden.
            dg_display.TheDataGrid.Visible = False

            ' כותרת עמודת שורה

            dg_display.TheDataGrid.Columns(intColIndex).HeaderText = Language("PP_Level")

            If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                intColIndex += 1
                dg_display.TheDataGrid.Columns(intColIndex).HeaderText = Language("PP_MD_SpeedFanLevels")

                For i As Integer = 0 To m_intTableTotalRows - 1

                    ' Only the pressure column becomes a combo box, and its choices are the three
                    ' strings of m_strFanPressEnum.
                    dg_display.CellPresentation(i, intColIndex) = New DataGridViewComboBoxCell

                Next

                For i As Integer = 0 To m_intTableTotalRows - 1

                    For j As Integer = 0 To m_strFanPressEnum.Count - 1

                        dg_display.ComboCellList(i, 1) = m_strFanPressEnum(j)

                    Next

                Next


            End If

            ' בשלב זה אזור ההערות הוא רכוב למספום של עמודות
            ' ולא מופיע עמודה אחת ימנית ריקה כמצב הרגיל
            intColIndex += 1

            ' כותרת של יתר העמודות
            For intCol = 0 To m_listStrColumnsHeaders.Count - 1
                dg_display.TheDataGrid.Columns(intColIndex).HeaderText = m_listStrColumnsHeaders(intCol)
                intColIndex += 1
            Next

            ' With a 3D card, column 1 gets two decimals and the loop counter is stepped past it,
            ' so column 1 gets no centre alignment while column 2 gets the normal settings on that
            ' same pass.
            For intCol = 0 To m_intTableTotalColumns - 1

                If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) AndAlso intCol = 1 Then

                    dg_display.ColumnFormat(intCol) = "{0:0.00}"
                    intCol += 1

                End If

                dg_display.ColumnAlignment(intCol) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(intCol) = "{0:0}"

            Next

            ' טבלה 3.88 ומעלה
            If m_enumTableVersion >= TableVersion.Ver_2 Then

                ' Fan n sits in grid column n, or n + 1 when the pressure column exists; for
                ' example fan 1 with a 3D card is column 2.
                For intColIndex = 1 To m_intTotalSpeedFan

                    If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                        intFanColumn = intColIndex + 1

                    Else

                        intFanColumn = intColIndex

                    End If

                    objColumn = m_listObjFansData.Values(intColIndex - 1)

                    For intRowIndex = 1 To m_intTableTotalRows

                        ' Levels whose cycle is off can't be edited in that fan's column.
                        If objColumn.GetCycleState(intRowIndex) = FAN_OFF Then

                            dg_display.TheDataGrid.Rows(intRowIndex - 1).Cells(intFanColumn).ReadOnly = True

                        End If

                    Next

                Next

            End If

            ' Rows are 0-based, so with FirstTunnelLevel 12 the rows 11 to 29 (levels 12 to 30)
            ' are marked as tunnel levels.
            If m_objProgramSetup.FirstTunnelLevel > 0 Then

                If m_structVentPanelProperties Is Nothing Then

                    m_structVentPanelProperties = New VentPanelProperties
                    m_structVentPanelProperties.ShowCapacityHelper = False
                    m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")

                End If

                m_structVentPanelProperties.ShowTunnelHelper = True

                m_boolShowVentPanel = True

                For intRowIndex = 0 To m_intTableTotalRows - 1

                    If intRowIndex >= m_objProgramSetup.FirstTunnelLevel - 1 Then

                        dg_display.TheDataGrid.Rows(intRowIndex).HeaderCell.Style.BackColor = Color.LightSalmon

                    End If

                Next

            End If

            ' עמודת הכותרת מוגנת מדה
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' הצגת הטבלה
            dg_display.TheDataGrid.Visible = True

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Always 30 rows, one per speed level, matching the 30 levels in each fan block.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        ' 30 מדרגות מהירות
        m_intTableTotalRows = 30

    End Sub

    ''' <summary>
    ''' Fills the editable table from the stored data: level numbers in column 0, pressures in
    ''' column 1 when a 3D card exists, and one column per fan; UpdateHelpArray is called last so
    ''' that ValueValidation can restore these values.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim intRowIndex As Integer
        Dim intStartColNum As Integer

        Dim intCycleRow As Integer

        Dim objColumn As FanData = New FanData

        Try

            ' כותרת שורות
            For intRowIndex = 0 To 29

                dg_table.Cell(intRowIndex, 0) = intRowIndex + 1

            Next

            ' The same column offset as the display, where the 3D card shifts every fan one column
            ' right.
            For intCol As Integer = 1 To m_intTotalSpeedFan

                If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                    intStartColNum = intCol + 1

                Else

                    intStartColNum = intCol

                End If

                objColumn = m_listObjFansData.Values(intCol - 1)

                For intRowIndex = 0 To 29

                    intCycleRow = intRowIndex + 1

                    ' And evaluates both sides, which is safe here because cycle states exist for
                    ' all 30 levels; in version 1 the state stays at the default 1, so values are
                    ' always shown.
                    If m_enumTableVersion >= TableVersion.Ver_2 And objColumn.GetCycleState(intCycleRow) = FAN_OFF Then

                        dg_table.Cell(intRowIndex, intStartColNum) = "---"

                    Else

                        dg_table.Cell(intRowIndex, intStartColNum) = objColumn.GetSpeedValue(intCycleRow)

                    End If

                Next

            Next

            If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                For i As Integer = 0 To m_listPressureList.Count - 1

                    dg_table.Cell(i, 1) = m_listPressureList.Item(i)

                Next

            End If

            ' מערך עזר
            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Copies the edited table back into the fan data and the pressure list, so that
    ''' CopyDataForTransmit sends the user's values.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim objFanKey As Integer
        Dim objFanData As FanData
        Dim intCycleRow As Byte

        ' Adds 1 to each fan's table column when the pressure column occupies column 1.
        Dim intAdditionalVirtualCard As Integer = IIf(m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN), 1, 0)

        Try

            For intColumn As Integer = 1 To m_intTotalSpeedFan

                objFanKey = m_listObjFansData.Keys(intColumn - 1)
                objFanData = m_listObjFansData.Item(objFanKey)

                ' The fan is removed and added again under the same key once its values are
                ' updated.
                m_listObjFansData.Remove(objFanKey)

                For intRowIndex As Byte = 0 To 29

                    intCycleRow = intRowIndex + 1

                    ' Non-numeric cells such as the "---" shown for off levels are skipped, so
                    ' those levels keep their stored speed value.
                    If IsNumeric(dg_table.Cell(intRowIndex, intColumn + intAdditionalVirtualCard)) Then

                        objFanData.UpateSpeedValue(intCycleRow, dg_table.Cell(intRowIndex, intColumn + intAdditionalVirtualCard))

                    End If

                Next

                m_listObjFansData.Add(objFanKey, objFanData)

            Next

            If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) Then

                m_listPressureList.Clear()

                For i As Integer = 0 To 29

                    ' Replaces all 30 pressure strings with the values in column 1, which
                    ' CopyDataForTransmit then converts back to indexes.
                    m_listPressureList.Add(dg_table.Cell(i, 1))

                Next

            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ''' <summary>
    ''' The pressure column is accepted as entered; any other cell must pass CheckPercentageValue (a
    ''' 0 to 100 range is shown), otherwise the cell is reset to the last accepted value kept in
    ''' help_array.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim objValue As Object = dg_table.Cell(row_num, col_num)

        If m_objConfigurator.CardExist(CARD_KIND.THREE_D_TUNNEL_FAN) AndAlso col_num = 1 Then

            help_array(row_num, col_num) = dg_table.Cell(row_num, col_num)

        Else

            If CheckPercentageValue(objValue) Then

                help_array(row_num, col_num) = dg_table.Cell(row_num, col_num)

            Else

                ShowMinMaxMsg(Language("PB_Message5"), 0, 100)

                ' Restores the value recorded by UpdateHelpArray or by the last accepted edit, so
                ' a rejected entry never reaches UpdateStruct.
                dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)

            End If

        End If

    End Sub

End Class
