' Shows the temperature curve set points as a two-column grid of label and value, with 2 rows
' normally and 12 in natural ventilation mode. In that mode rows 9 to 11 hold three values owned
' by a linked Sys_RadiantHeaters object, found among RelatedObjects in InitializeTable or set
' through RadiantHeatersSetPointTable. ConvertDataFromStructureToDataTable fills the grid and the
' help array, ValueValidation checks each edit against a per-row range and restores the help_array
' value on rejection, and UpdateStruct writes the grid back to both structs. TransmitData sends
' the radiant heater table first and this table only if that succeeds.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Collections.Generic
Imports DalnoMex
Imports DalnoMexEx
Imports Ralsator
Imports SolnoLio
Imports ZalviNo

Public Class Sys_Temp_Curve : Inherits cPlatinumTable
    '/////////////////////////////////////////////////
    Public m_structSysTempCurve As Sys_TempCurve_Struct
    '/////////////////////////////////////////////////
    Private m_objSysRadiantHeaters As Sys_RadiantHeaters

    Public Sub New()
        m_intTableCommandID = 101
        ' Column headers are hidden because column 0 already carries the row labels.
        _ShowColumnsHeader = False
    End Sub

    ''' <summary>
    ''' Exposes the last copied or edited Reminder; UpdateVariables hands the same value out through
    ''' a ByRef argument.
    ''' </summary>
    ReadOnly Property Reminder As Single
        Get
            Return m_structSysTempCurve.Reminder
        End Get

    End Property

    ''' <summary>
    ''' Alternative to the RelatedObjects lookup; the untyped value is stored as is, relying on
    ''' Option Strict Off for the conversion.
    ''' </summary>
    WriteOnly Property RadiantHeatersSetPointTable
        Set(ByVal value)
            m_objSysRadiantHeaters = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        '//////////////////////////////////////////////////////
        '//////////////////////////////////////////////////////
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matches by runtime type name; if several Sys_RadiantHeaters objects are present, the
        ' last one found stays linked.
        For index As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(index).GetType.Name
                Case "Sys_RadiantHeaters"
                    m_objSysRadiantHeaters = _RelatedObjects(index)
            End Select
        Next

    End Sub


    Public Overrides Function TransmitData(ByVal Primery As Byte,
                                           ByVal offset As UInt16) As Boolean
        '///////////////////////////////////////////
        Dim transmit_result As Boolean
        '///////////////////////////////////////////

        If (Not m_objSysRadiantHeaters Is Nothing) Then
            ' The radiant heater struct may have been changed by UpdateStruct, so it is packed
            ' into its buffer right before sending.
            m_objSysRadiantHeaters.CopyData(DataDirection.ToArray)
            transmit_result = m_objSysRadiantHeaters.TransmitData(Primery, offset)
            ' A failed radiant heater transmit stops here and this table is not sent; with no
            ' linked object only this table goes out.
            If Not transmit_result Then Return False
        End If
        Return MyBase.TransmitData(Primery, offset)

    End Function


    ''' <summary>
    ''' Unlike the linked tables there is no version dispatch; the ten fields share one data_index
    ''' from 1, with a Dummy slot between Temp_Comp_Percent and Offset.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        '/////////////////////////////////////////////////
        Dim data_index As Integer
        '/////////////////////////////////////////////////
        data_index = 1
        ElementConverterA(conv_buf, m_structSysTempCurve.Min_Tun_Fan_On, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Min_Heater, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Temp_Comp_Percent, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Dummy, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Offset, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Reminder, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Target_Hyst, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Heater_Hyst, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Fast_Cool_respond, data_direction, data_index)
        ElementConverterA(conv_buf, m_structSysTempCurve.Non_Brood_diff, data_direction, data_index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        '/////////////////////////////////////////////////
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Column 0 holds the Language labels, so only column 1 is editable.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"

        ' Extra formatting only applies in natural ventilation mode, where SetRowsAndColsNum gives
        ' 12 rows; rows 4 and 11 keep the default format.
        If m_enumVentMode = VentMode.eNaturalVent Then
            ' Row 6 becomes a combo whose options PP_Min_Vent_Combo0 to 2 match the key built from
            ' Min_Heater in ConvertDataFromStructureToDataTable.
            dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(6, 1) = Language("PP_Min_Vent_Combo0")
            dg_display.ComboCellList(6, 1) = Language("PP_Min_Vent_Combo1")
            dg_display.ComboCellList(6, 1) = Language("PP_Min_Vent_Combo2")

            dg_display.CellFormat(2, 1) = "{0:0.0}"
            dg_display.CellFormat(3, 1) = "{0:0.0}"
            dg_display.CellFormat(5, 1) = "{0:0.0}"
            dg_display.CellFormat(7, 1) = "{0:0.0}"
            dg_display.CellFormat(9, 1) = "{0:0.0}"
            dg_display.CellFormat(10, 1) = "{0:0.0}"

            ' Row 8 is a section header; its value cell is set to an empty string and it is
            ' skipped in UpdateStruct.
            dg_display.SetRowAsHeader(8, 0)

        End If

        Return True

    End Function

    ''' <summary>
    ''' The row count chosen here bounds the label loop in ConvertDataFromStructureToDataTable, so
    ''' it must run first.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        '/////////////////////////////////////////////////
        m_intTableTotalColumns = 2

        If m_enumVentMode = VentMode.eNaturalVent Then
            m_intTableTotalRows = 12
        Else
            m_intTableTotalRows = 2
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        '/////////////////////////////////////////////////
        Dim row_index As Integer
        '/////////////////////////////////////////////////
        For row_index = 0 To m_intTableTotalRows - 1
            ' Labels are keyed from 1, e.g. row_index 0 gives PP_Set_Points1 and row 11 gives
            ' PP_Set_Points12.
            dg_table(row_index, 0) = Language("PP_Set_Points" & CStr(row_index + 1))
        Next
        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)

        If m_enumVentMode = VentMode.eNaturalVent Then
            dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
            dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
            ' Temp_Comp_Percent is shown raw, not through DiffToView, which matches its 0 to 30
            ' limits in ValueValidation.
            dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
            dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
            ' Min_Heater selects the combo text, e.g. a value of 1 gives
            ' Language("PP_Min_Vent_Combo1").
            dg_table(6, 1) = Language("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
            dg_table(7, 1) = DiffToView(m_structSysTempCurve.Non_Brood_diff)
            dg_table(8, 1) = ""

            ' These rows read the linked radiant heater struct, so in natural ventilation mode a
            ' Sys_RadiantHeaters object must be linked before this runs.
            dg_table(9, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
            dg_table(10, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
            dg_table(11, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time

        End If

        ' Stores the shown values so ValueValidation can restore a cell when an edit is rejected.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
                                      ByRef dg_display As datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)

        ' Difference values go back through DiffToTransmit, the reverse of the DiffToView used
        ' when filling the grid.
        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))

        If m_enumVentMode = VentMode.eNaturalVent Then
            m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
            m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
            m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
            m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
            ' Row 6 is taken from the display grid's combo cell rather than dg_table and converted
            ' with CByte.
            m_structSysTempCurve.Min_Heater = CByte(dg_display(6, 1))
            m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(dg_table(7, 1))

            ' Rows 9 to 11 write into the linked object's struct; TransmitData then packs and
            ' sends that table ahead of this one.
            m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(9, 1))
            m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(10, 1))
            m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(11, 1)
        End If

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer,
                                         ByVal col_num As Integer,
                                         ByRef dg_table As datagridTable)
        '/////////////////////////////////////////////////////////////////////////////////
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_value As Object

        ' The edited value is read before the row checks, but only used for rows that are
        ' validated.
        new_value = dg_table(row_num, col_num)

        ' Row 6 is a combo with fixed choices, and rows past 11 do not exist in either mode, so
        ' they are not checked.
        If row_num = 6 Or row_num > 11 Then
            Exit Sub
        End If

        ' An empty cell is treated as a cancelled edit and the previous value from help_array is
        ' put back.
        If new_value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Non-numeric input, or input that fails CheckMinus, is rejected the same way, without
            ' a message.
            If (Not CheckMinus(new_value)) Or (Not IsNumeric(new_value)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                Select Case row_num
                    ' Limits for difference rows pass through DiffToView so they are compared in
                    ' the same form the grid shows; row 8 has no case, so its limits stay 0 and 0.
                    Case 0
                        min_value = DiffToView(-5.5)
                        max_value = DiffToView(5.5)
                    Case 1
                        min_value = DiffToView(0)
                        max_value = DiffToView(55)
                    Case 2
                        min_value = DiffToView(0.2)
                        max_value = DiffToView(2)
                    Case 3
                        min_value = DiffToView(0.2)
                        max_value = DiffToView(10)
                    Case 4
                        ' Temp_Comp_Percent is checked in raw units, 0 to 30.
                        min_value = 0
                        max_value = 30
                    Case 5
                        min_value = DiffToView(0.5)
                        max_value = DiffToView(10)
                    Case 7
                        min_value = DiffToView(-55.5)
                        max_value = DiffToView(10)
                    Case 9
                        min_value = DiffToView(-10)
                        max_value = DiffToView(10)
                    Case 10
                        min_value = DiffToView(0)
                        max_value = DiffToView(10)
                    Case 11
                        ' Ignition_Rad_Time is also raw, 0 to 240, matching how rows 11 and 4 are
                        ' shown without conversion.
                        min_value = 0
                        max_value = 240
                End Select

                ' An out-of-range value shows the allowed range and is restored; an accepted one
                ' becomes the new fallback in help_array.
                If Not CheckMinMaxValue(new_value, min_value, max_value) Then
                    ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = new_value
                End If

            End If

        End If
    End Sub

    Public Overrides Sub UpdateVariables(ByRef temp_reminder As Single)
        temp_reminder = m_structSysTempCurve.Reminder
    End Sub

End Class
