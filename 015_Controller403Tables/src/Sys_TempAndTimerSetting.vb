' Presents settings owned by four other tables as one ten-row grid and keeps no structure of its
' own; the four are the temperature curve, ventilation levels, stir fan and radiant heaters.
' InitializeTable finds those tables among the related objects, and
' ConvertDataFromStructureToDataTable reads their structures into the grid. ValueValidation checks
' each edit against the help_array snapshot, and UpdateStruct writes the grid back into their
' structures. TransmitData then packs and sends each of the four tables in turn, so
' InitializeTable must run before any grid or transmit call.
Imports System.Windows.Forms
Imports SolnoLio, DalnoMex


'***************************************** SET POINTS TABLES ****************************************
Public Class Sys_TempAndTimerSetting
    Inherits cPlatinumTable


    ''' <summary>
    ''' These reference the related tables whose structures this grid edits, and all of them are
    ''' assigned in InitializeTable.
    ''' </summary>
    Private m_objSysRadiantHeaters As Sys_RadiantHeaters
    Private m_objSysVentilationLevels As Sys_VentilationLevels
    Private m_objSysStirFan As Sys_StirFan
    Private m_objSysTemperatureCurve As Sys_Temp_Curve

    Public Sub New()
        _ShowColumnsHeader = False
        m_strTableName = ""
        ' Temporary value; InitializeTable replaces it with the relay layout of the temperature
        ' curve.
        _RelaysLayout = RelaysLayout
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matches each related object by its runtime type name. Objects of other types are
        ' ignored, and a later object of the same type replaces an earlier one.
        For index As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(index).GetType().Name

                Case "Sys_VentilationLevels"
                    m_objSysVentilationLevels = _RelatedObjects.Item(index)
                Case "Sys_Temp_Curve"
                    m_objSysTemperatureCurve = _RelatedObjects.Item(index)
                Case "Sys_StirFan"
                    m_objSysStirFan = _RelatedObjects.Item(index)
                Case "Sys_RadiantHeaters"
                    m_objSysRadiantHeaters = _RelatedObjects.Item(index)


            End Select

        Next

        ' A Sys_Temp_Curve and a Sys_RadiantHeaters must be among the related objects, because
        ' both are dereferenced here.
        _RelaysLayout = m_objSysTemperatureCurve.RelaysLayout

        ' Takes the language texts and temperature unit from the radiant heaters table, so labels
        ' and units match it.
        Language = m_objSysRadiantHeaters.LangCollection
        TemperatureUnit = m_objSysRadiantHeaters.TemperatureUnit

    End Sub

    ''' <summary>
    ''' Nothing is read here: both overloads report success, and the values shown come from the
    ''' structures of the related tables.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        Return True
    End Function
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal bytes_to_read As UShort, ByVal offset As UShort) As Boolean
        Return True
    End Function
    Public Overrides Function TransmitData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean

        ' All four structures are packed into their buffers first and then sent in a fixed order.
        m_objSysRadiantHeaters.CopyData(DataDirection.DirectionToBuffer)
        m_objSysVentilationLevels.CopyData(DataDirection.DirectionToBuffer)
        m_objSysStirFan.CopyData(DataDirection.DirectionToBuffer)
        m_objSysTemperatureCurve.CopyData(DataDirection.DirectionToBuffer)


        ' The first failed transmission returns False and skips the remaining tables, and tables
        ' already sent are not rolled back.
        If Not m_objSysRadiantHeaters.TransmitData(Primary, offset) Then
            Return False
        End If

        If Not m_objSysVentilationLevels.TransmitData(Primary, offset) Then
            Return False
        End If

        If Not m_objSysStirFan.TransmitData(Primary, offset) Then
            Return False
        End If

        Return m_objSysTemperatureCurve.TransmitData(Primary, offset)

    End Function
    ''' <summary>
    ''' Left empty because the related tables do their own copying inside TransmitData.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        With dg_display

            .set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)
            .TheDataGrid.Columns(0).ReadOnly = True
            ' Row 6 is a drop-down with a stop entry and a continue entry, whose language keys end
            ' in 0 and 1, the same suffixes StirFlag supplies.
            .set_CellPresentation(6, 1, New DataGridViewComboBoxCell)
            .set_ComboCellList(6, 1, Language("PP_Stop_Cont0"))
            .set_ComboCellList(6, 1, Language("PP_Stop_Cont1"))

            ' Rows 3 and 7 are section headings with empty values, and rows 2 and 8 are
            ' differentials shown with one decimal.
            .SetRowAsHeader(3, 0)
            .set_CellFormat(2, 1, "{0:0.0}")
            .SetRowAsHeader(7, 0)
            .set_CellFormat(8, 1, "{0:0.0}")

        End With

        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer

        ' Row labels run from PP_S_Set_Points21 to PP_S_Set_Points30; for example, i = 0 gives 0 +
        ' 21.
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0, -1) = Language("PP_S_Set_Points" & i + 21)
        Next

        dg_table(0, 1, -1) = m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On
        dg_table(1, 1, -1) = m_objSysVentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay

        dg_table(2, 1, -1) = DiffToView(m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff)

        dg_table(3, 1, -1) = ""

        dg_table(4, 1, -1) = m_objSysStirFan.m_structSetStirFan.Stir_Dev
        dg_table(5, 1, -1) = m_objSysStirFan.m_structSetStirFan.stir_Duration
        ' Shows the stir flag as text by appending its value to the key, so StirFlag = 1 shows
        ' PP_Stop_Cont1.
        dg_table(6, 1, -1) = Language("PP_Stop_Cont" & m_objSysStirFan.m_structSetStirFan.StirFlag)

        dg_table(7, 1, -1) = ""

        dg_table(8, 1, -1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
        dg_table(9, 1, -1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time

        ' Takes the snapshot that ValueValidation uses to restore a cell after rejected input.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Header rows 3 and 7 are not written back.
        m_objSysTemperatureCurve.m_structSysTempCurve.Min_Tun_Fan_On = dg_table(0, 1, -1)
        m_objSysVentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay = dg_table(1, 1, -1)

        m_objSysTemperatureCurve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(dg_table(2, 1, -1))

        m_objSysStirFan.m_structSetStirFan.Stir_Dev = dg_table(4, 1, -1)
        m_objSysStirFan.m_structSetStirFan.stir_Duration = dg_table(5, 1, -1)
        ' Unlike every other row here, the stir flag is read from the display grid's combo cell
        ' and not from dg_table.
        m_objSysStirFan.m_structSetStirFan.StirFlag = dg_display.Item(6, 1)

        m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(8, 1, -1))
        m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(9, 1, -1)


    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim entered_val As Object = dg_table(row_num, col_num, -1)

        Select Case row_num
            ' The combo cell offers only fixed choices, so it skips the numeric checks.
            Case 6 'Stir Flag
                Exit Sub
        End Select

        If (entered_val.ToString = "") Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        If (Utilities.CheckMinus(entered_val) = False) Or (Not IsNumeric(entered_val)) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Rows 3 and 7 set no limits, so their min and max stay 0.
        Select Case row_num

            Case 0 'Minimum Tunnel Temperature for Fan Activation
                max_val = 60
                min_val = 0
            Case 1 'Tunnel Fans Delay Time
                max_val = 300
                min_val = 1
            Case 2 'Day Zone2 Non-Brooding Temp. Differential
                ' The differential limits are given in transmit units and converted with
                ' DiffToView, so they compare with the displayed value.
                max_val = DiffToView(10)
                min_val = DiffToView(-55.5)
            Case 3  'Stir Start
            Case 4 'Stir Device
                max_val = 999
                min_val = -999
            Case 5 'Stir Operation Timer
                max_val = 999
                min_val = 0
            Case 7  'Heaters 1 & 2 Operation (Radiant)
            Case 8 'Heaters 1,2,3 & 4 Operation (Radiant Heaters)
                ' Only the maximum is converted; the minimum stays a plain 0.
                max_val = DiffToView(10)
                min_val = 0
            Case 9  'Delay Time For Low Level Heaters (Ignition) Operation
                max_val = 240
                min_val = 0
        End Select

        ' Input out of range shows the limits and reverts to the snapshot, while accepted input
        ' becomes the new snapshot.
        If Utilities.CheckMinMaxValue(entered_val, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val) ' error message: value outside min/max limits
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = entered_val
        End If

    End Sub

    ''' <summary>
    ''' Reports whether any relay from RADIANT1LOW up to 64 appears in _RelaysLayout, returning True
    ''' at the first match.
    ''' </summary>
    Private Function CheckRadiant() As Boolean

        For i As modConsts.Relays = modConsts.Relays.RADIANT1LOW To 64
            ' Array.Exists passes only the element to the predicate, so the value being searched
            ' for is stored in Utilities.SearchedValue before each call.
            Utilities.SearchedValue = i
            If Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                Return True
            End If
        Next

        Return False

    End Function

End Class
