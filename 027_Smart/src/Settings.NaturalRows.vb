' Fills a datagridTable with natural-mode settings read from m_structSettings, one row per value,
' in a fixed column layout: column 0 holds a label built from Language lookups, column 1 the
' displayed value, column 2 a dotted key naming the field, and column 3 what increase returns for
' the shared row counter. Both methods use m_intRowIndex as the cursor for the row being written,
' so their rows follow whatever rows came before. Rows shown through DiffToView are also recorded
' in Decimal_rows, and the section title row is recorded in header_rows_list.
Imports DalnoMex
Imports SolnoLio


Partial Public Class Settings
    Inherits cSmartTable

    ''' <summary>
    ''' Adds eleven rows for one curtain, all read from
    ''' m_structSettings.CurtainSetting(CurtainNumber), with no title row of its own. Unlike
    ''' AddNaturalSetting, it checks only m_enumAllowNatural and not whether a CURTAIN_OPEN group
    ''' exists.
    ''' </summary>
    Private Sub AddCurtainsNaturalSetting(ByRef dg_table As datagridTable, CurtainNumber As Curtains)
        ' When natural mode is not YES, the method returns without touching dg_table or any
        ' counter, so row numbering continues as if these rows did not exist.
        If m_enumAllowNatural = YES_NO.YES Then
            dg_table.AddRow()
            ' Labels join translated words with single spaces; m_strDegree is appended on both
            ' diff rows, as m_strSec is on the delay row.
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Open") & " " & Language("SM_Diff") & " " & m_strDegree
            ' OpenDiff goes through DiffToView rather than being shown as stored. This row and
            ' CloseDiff are the only curtain rows also listed in Decimal_rows; the other nine show
            ' raw values.
            dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.CurtainSetting(CurtainNumber).OpenDiff)
            ' & binds looser than +, so CurtainNumber + 1 is computed first: a curtain whose enum
            ' value is 0 gets the key "CurtainSetting.OpenDiff#1". The key suffix is therefore one
            ' above the index used into CurtainSetting.
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.OpenDiff#" & CurtainNumber + 1
            ' This runs before the column 3 assignment, which is the only step in the block that
            ' calls increase on m_intRowIndex. The number stored in Decimal_rows is therefore the
            ' row these cells were written to; moved after that call, it would record whatever
            ' index increase leaves behind.
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            ' No other statement changes m_intRowIndex between rows, so the next AddRow block
            ' writes its cells at the index increase leaves here. Without this call, every row
            ' would write to the same index.
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Close") & " " & Language("SM_Diff") & " " & m_strDegree
            dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.CurtainSetting(CurtainNumber).CloseDiff)
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.CloseDiff#" & CurtainNumber + 1
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Delay") & " " & m_strSec
            ' From here on, values go into column 1 unconverted and the rows get no Decimal_rows
            ' entry.
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).delay
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.delay#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Open")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).MinOpen
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.MinOpen#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Open")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).MaxOpen
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.MaxOpen#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Step")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).Step_Size
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.Step_Size#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_WindDirection") & " " & Language("SM_From")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).WindDirFrom
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.WindDirFrom#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_WindDirection") & " " & Language("SM_To")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).WindDirTo
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.WindDirTo#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Close") & " " & Language("SM_WindSpeed")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).CloseWindSpeed
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.CloseWindSpeed#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Open") & " " & Language("SM_In") & " " & Language("SM_Direction")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).MinOpenWindSpeedIn
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.MinOpenWindSpeedIn#" & CurtainNumber + 1
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table.Item(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Open") & " " & Language("SM_Out") & " " & Language("SM_Direction")
            dg_table.Item(m_intRowIndex, 1) = m_structSettings.CurtainSetting(CurtainNumber).MinOpenWindSpeedOut
            dg_table.Item(m_intRowIndex, 2) = "CurtainSetting.MinOpenWindSpeedOut#" & CurtainNumber + 1
            ' The block ends with m_intRowIndex wherever this final increase leaves it, and that
            ' is where any later rows begin.
            dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If
    End Sub
    ''' <summary>
    ''' Adds the NATURAL section. It needs both a curtain (CURTAIN_OPEN) group and m_enumAllowNatural = YES;
    ''' otherwise it adds nothing.
    ''' </summary>
    Private Sub AddNaturalSetting(ByRef dg_table As datagridTable)
        ' If the device manager reports no CURTAIN_OPEN group, m_enumAllowNatural is never
        ' checked, and no row, list entry or counter change happens.
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_OPEN) Then
            If m_enumAllowNatural = YES_NO.YES Then
                dg_table.AddRow()
                ' The title row's number is stored in header_rows_list at the slot increase
                ' returns for m_intHeaderRowIndex. This happens before anything changes
                ' m_intRowIndex.
                header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
                ' Here increase on m_intRowIndex is the row argument itself, so the title fills
                ' only column 0. Its other columns stay as AddRow left them, with no key and no
                ' column 3 value.
                dg_table.Item(increase(m_intRowIndex), 0) = Language("SM_Natural").ToString().ToUpper()
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_From") & " " & Language("SM_Day")
                ' FromDay and ToDay are shown as stored, while the two time rows below are
                ' converted by FromNumToTime for display.
                dg_table.Item(m_intRowIndex, 1) = m_structSettings.NaturalSeeting.FromDay
                ' The keys in this section have no # suffix because there is only one
                ' NaturalSeeting. Their prefix "Natural." differs from that field's name, so a key
                ' does not spell the field path exactly.
                dg_table.Item(m_intRowIndex, 2) = "Natural.FromDay"
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_To") & " " & Language("SM_Day")
                dg_table.Item(m_intRowIndex, 1) = m_structSettings.NaturalSeeting.ToDay
                dg_table.Item(m_intRowIndex, 2) = "Natural.ToDay"
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_From") & " " & Language("SM_Time")
                dg_table.Item(m_intRowIndex, 1) = FromNumToTime(m_structSettings.NaturalSeeting.FromTime)
                dg_table.Item(m_intRowIndex, 2) = "Natural.FromTime"
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_To") & " " & Language("SM_Time")
                dg_table.Item(m_intRowIndex, 1) = FromNumToTime(m_structSettings.NaturalSeeting.ToTime)
                dg_table.Item(m_intRowIndex, 2) = "Natural.ToTime"
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                ' The four temperature diff rows starting here, plus TemperatureBand, are each
                ' shown through DiffToView. Each is recorded in Decimal_rows before column 3 moves
                ' the counter, as in the curtain rows.
                dg_table.Item(m_intRowIndex, 0) = Language("SM_Lo") & " " & Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
                dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.NaturalSeeting.LoTemperatureDiff)
                dg_table.Item(m_intRowIndex, 2) = "Natural.LoTemperatureDiff"
                Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_High") & " " & Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
                dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.NaturalSeeting.HiTemperatureDiff)
                dg_table.Item(m_intRowIndex, 2) = "Natural.HiTemperatureDiff"
                Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_Lo") & " " & Language("SM_Out") & " " & Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
                dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.NaturalSeeting.LoOutTemperatureDiff)
                dg_table.Item(m_intRowIndex, 2) = "Natural.LoOutTemperatureDiff"
                Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_High") & " " & Language("SM_Out") & " " & Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
                dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.NaturalSeeting.HiOutTemperatureDiff)
                dg_table.Item(m_intRowIndex, 2) = "Natural.HiOutTemperatureDiff"
                Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Band") & " " & m_strDegree
                ' TemperatureBand has no Diff word in its label, yet it is converted and recorded
                ' in Decimal_rows exactly like the diff rows above.
                dg_table.Item(m_intRowIndex, 1) = DiffToView(m_structSettings.NaturalSeeting.TemperatureBand)
                dg_table.Item(m_intRowIndex, 2) = "Natural.TemperatureBand"
                Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)

                ' The two wind-speed rows close the section with raw values and no Decimal_rows
                ' entry. With both conditions met, the section totals one title row plus eleven
                ' value rows, five of them recorded in Decimal_rows.
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_WindSpeed") & " " & Language("SM_Enter")
                dg_table.Item(m_intRowIndex, 1) = m_structSettings.NaturalSeeting.MaxWindSpeedEnter
                dg_table.Item(m_intRowIndex, 2) = "Natural.MaxWindSpeedEnter"
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                dg_table.Item(m_intRowIndex, 0) = Language("SM_Exit") & " " & Language("SM_WindSpeed")
                dg_table.Item(m_intRowIndex, 1) = m_structSettings.NaturalSeeting.ExitWindSpeed
                dg_table.Item(m_intRowIndex, 2) = "Natural.ExitWindSpeed"
                ' This last increase leaves m_intRowIndex at the point where any rows added after
                ' this section start.
                dg_table.Item(m_intRowIndex, 3) = increase(m_intRowIndex)
            End If
        End If

    End Sub
End Class
