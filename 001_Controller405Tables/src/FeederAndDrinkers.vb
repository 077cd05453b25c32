' Builds the feeder-and-drinkers grid, whose columns depend on which relay pairs exist in
' _RelaysLayout. SetRowsAndColsNum runs first. It sets feeder_position, feeder_line and
' drinker_line and counts the columns from them. DisplayDataGridVer7 then uses the same flags, in
' the same order, to put headers on those columns. It formats each column by matching its header
' text.
Imports Controller_405_Tables.modConsts
Imports Ralsator.modConstsDecorators

Public Class FeederAndDrinkers
    Inherits Controller_403_Tables.FeederAndDrinkers
    Public Sub New()
    End Sub
    Public Overrides Function DisplayDataGridVer7(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        Dim i As Integer = 1
        ' The header index i moves on only for features that are present, so headers stay in line
        ' with the column order counted in SetRowsAndColsNum.
        If feeder_position Then
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers0")
            i += 1
        End If
        If feeder_line Then
            ' LengthUnit 0 selects the alternative header text for the line columns.
            If LengthUnit = 0 Then
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers3")
            Else
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers1")
            End If
            i += 1
        End If
        If drinker_line Then
            If LengthUnit = 0 Then
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers4")
            Else
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers2")
            End If
            i += 1
        End If
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            ' Columns are picked by their header text: the day and feeder-position columns show
            ' whole numbers, and every other column shows one decimal.
            If dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Day") Or dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers0") Then
                dg_display.ColumnFormat(i) = "{0:0}"
            Else
                dg_display.ColumnFormat(i) = "{0:0.0}"
            End If
        Next
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 10
        m_intTableTotalColumns = 0
        ' Utilities.SearchedValue is shared state read by the FindItemInArray predicate, so it
        ' must be set before each Array.Exists call.
        Utilities.SearchedValue = Relays.FEEDER_WIN_OP
        Dim bool_result As Boolean = Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray)
        Utilities.SearchedValue = Relays.FEEDER_WIN_CL
        bool_result = bool_result And Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray)
        ' A feature counts only when both relays of its pair exist; here both the feeder winch
        ' open and close relays are needed.
        If bool_result Then
            m_intTableTotalColumns += 1
            feeder_position = True
        End If
        Utilities.SearchedValue = Relays.FEED_LINE_UP
        bool_result = Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray)
        Utilities.SearchedValue = Relays.FEED_LINE_DN
        bool_result = bool_result And Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray)
        If bool_result Then
            m_intTableTotalColumns += 1
            feeder_line = True
        End If
        Utilities.SearchedValue = Relays.DRINK_LINE_UP
        bool_result = Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray)
        Utilities.SearchedValue = Relays.DRINK_LINE_DN
        bool_result = bool_result And Array.Exists(_RelaysLayout, AddressOf Utilities.FindItemInArray)
        If bool_result Then
            m_intTableTotalColumns += 1
            drinker_line = True
        End If
        ' When any feature exists, one column is added for the day. For example, with only
        ' feed-line and drink-line relays present there are 3 columns. With none present the table
        ' keeps 1 column and do_not_open is set to True.
        If m_intTableTotalColumns > 0 Then
            m_intTableTotalColumns += 1
            do_not_open = False
        Else
            m_intTableTotalColumns = 1
            do_not_open = True
        End If
    End Sub

End Class
