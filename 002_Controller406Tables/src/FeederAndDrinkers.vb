' Decides which columns the feeder and drinker table has from the relay layout, and labels them.
' SetRowsAndColsNum must run before DisplayDataGridVer7. It fixes ten rows, counts columns, and
' sets feeder_position, feeder_line and drinker_line only when both relays of the matching pair
' appear in _RelaysLayout. DisplayDataGridVer7 then places headers for just the flagged features
' after the day column and formats each column by its header.
Imports DalnoMex.Utilities
Imports Controller_405_Tables.FeederAndDrinkers

Public Class FeederAndDrinkers
    Inherits Controller_405_Tables.FeederAndDrinkers


    Sub New()

    End Sub

    Public Overrides Function DisplayDataGridVer7(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        'write the headers
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Day"))
        Dim count As Integer = 1
        ' Each present feature takes the next free column in the fixed order feeder position,
        ' feeder line, drinker line; with only a drinker line, column 1 gets the drinker header.
        If feeder_position = True Then 'move depends on what's avaliable
            dg_display.TheDataGrid.Columns(count).HeaderText = CStr(Language("PP_Feeder_And_Drinkers0"))
            count += 1
        End If
        If feeder_line = True Then
            ' Feet selects a different header key than any other length unit.
            If LengthUnit = DalnoMex.LengthUnits.Feet Then
                dg_display.TheDataGrid.Columns(count).HeaderText = CStr(Language("PP_Feeder_And_Drinkers3"))
            Else
                dg_display.TheDataGrid.Columns(count).HeaderText = CStr(Language("PP_Feeder_And_Drinkers1"))
            End If
            count += 1
        End If
        If drinker_line = True Then
            If LengthUnit = DalnoMex.LengthUnits.Feet Then
                dg_display.TheDataGrid.Columns(count).HeaderText = CStr(Language("PP_Feeder_And_Drinkers4"))
            Else
                dg_display.TheDataGrid.Columns(count).HeaderText = CStr(Language("PP_Feeder_And_Drinkers2"))
            End If
            count += 1
        End If
        'align & format
        count = 0
        ' Runs over m_intTableTotalColumns as counted by SetRowsAndColsNum.
        While count <= m_intTableTotalColumns - 1
            'align
            dg_display.ColumnAlignment(count) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            'format
            If dg_display.TheDataGrid.Columns(count).HeaderText = Language("PP_Day") Or _
                dg_display.TheDataGrid.Columns(count).HeaderText = Language("PP_Feeder_And_Drinkers0") Then
                ' Day and feeder-position columns show whole numbers; line columns show one
                ' decimal.
                dg_display.ColumnFormat(count) = "{0:0}"
                count += 1
            Else
                dg_display.ColumnFormat(count) = "{0:0.0}"
                count += 1
            End If
        End While
        Return True
    End Function
    'override from cTable
    Public Overrides Sub SetRowsAndColsNum()

        'ALWAYS HAS TEN ROWS!
        m_intTableTotalRows = 10
        'Start with zero
        m_intTableTotalColumns = 0
        'check if the user's configuration alows feeder position
        SearchedValue = Relays.FEEDER_WIN_OP
        ' FindItemInArray compares against the shared SearchedValue, so SearchedValue must be set
        ' before each Array.Exists call.
        Dim test As Boolean = Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray)
        SearchedValue = Relays.FEEDER_WIN_CL
        ' Both relays of the pair must exist; one alone does not enable the column.
        test = test And Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray)
        ' This method only ever sets the feature flags to True; it does not clear them.
        If test = True Then
            m_intTableTotalColumns += 1
            feeder_position = True
        End If
        'check if the user's configuration alows feeder line
        SearchedValue = Relays.FEED_LINE_UP
        ' test is reassigned here, so the previous pair's result does not carry over.
        test = Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray)
        SearchedValue = Relays.FEED_LINE_DN
        test = test And Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray)
        If test = True Then
            m_intTableTotalColumns += 1
            feeder_line = True
        End If
        'check if the user's configuration alows drinker line
        SearchedValue = Relays.DRINK_LINE_UP
        test = Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray)
        SearchedValue = Relays.DRINK_LINE_DN
        test = test And Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray)
        If test = True Then
            m_intTableTotalColumns += 1
            drinker_line = True
        End If
        ' The day column is added only when some feature exists; for example, a feeder line and a
        ' drinker line without feeder position give 2 + 1 = 3 columns.
        If m_intTableTotalColumns > 0 Then
            m_intTableTotalColumns += 1
            do_not_open = False
        Else
            ' With no feature, one column is kept and do_not_open is set to True.
            m_intTableTotalColumns = 1
            do_not_open = True
        End If

    End Sub

End Class
