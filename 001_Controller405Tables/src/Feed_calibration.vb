' Gives table classes for a scale layout and for feed calibration. Each one overrides base-class
' hooks to set up how its grid looks and, for feed calibration, what its rows hold. ScaleLayout
' turns column 1 into a localized combo box of scale types. FeedCalibration turns on the vent
' panel and sets its help text once base initialization has run. It then shows one read-only
' column per silo with the calibration method and factor.
Imports Ralsator.modConsts
Imports Controller_405_Tables.modConsts
Imports Ralsator.modConverters

Public Class ScaleLayout
    Inherits Ralsator.ScaleLayout

    Public Sub New()
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Channel")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Type")
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            ' Column 1 is a combo cell. For each row, the localized names for Installed_Scales
            ' values 0 through 6 are passed to that row's combo list.
            dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
            For i As Integer = 0 To m_intTableTotalRows - 1
                For j As Installed_Scales = 0 To 6
                    dg_display.ComboCellList(i, 1) = Language("PP_ScaleLayoutCombo_" & j.ToString)
                Next
            Next

            Return True

        Catch ex As Exception
            ' Any failure while setting up the grid is logged with the controller and command IDs,
            ' and False is returned so the caller knows the grid was not prepared.
            Utilities.WriteErrorToFile("SacleLayout", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try
    End Function
End Class

Public Class FeedCalibration
    Inherits Ralsator.FeedCalibration
    Public Sub New()
        ' Set before InitializeTable runs, so the vent panel is enabled when
        ' SetVentPanelProperties fills it.
        MyBase.m_boolShowVentPanel = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        ' Base initialization runs first; SetVentPanelProperties then clears and sets the panel
        ' strings.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        SetVentPanelProperties()
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer = 0
        ' The whole grid is read-only, so this table only shows data; the column 0 setting below
        ' does not change that.
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Feed")
        For i = 1 To m_intNumberOfSilos
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            ' Silo columns are headed by their 1-based number, and only the factor row (row 1)
            ' gets the three-decimal format.
            dg_display.TheDataGrid.Columns(i).HeaderText = i
            dg_display.CellFormat(1, i) = "{0:0.000}"
        Next
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim display_pulse() As Object = {Language("PP_Pulse"), Language("PP_Time"), Language("RelayCardTypeNames_CURRENT_SENSE")}
        dg_table(0, 0) = Language("PP_Method")
        dg_table(1, 0) = Language("PP_Factor")
        For i As Integer = 1 To m_intNumberOfSilos
            ' System picks the method label by index: 0 gives Pulse, 1 gives Time, 2 gives the
            ' current-sense name. Silo i reads struct entry i-1.
            dg_table(0, i) = display_pulse(m_structFeedCalibration(i - 1).System)
            dg_table(1, i) = WeightToViewNoFormat(m_structFeedCalibration(i - 1).Amount)
        Next
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        ' Two rows (method and factor) and five columns: column 0 holds the labels and columns 1
        ' to 4 hold silo values.
        m_intTableTotalRows = 2
        m_intTableTotalColumns = 5
    End Sub
    Protected Overrides Sub SetVentPanelProperties()
        m_structVentPanelProperties.CycleHelperStrings.Clear()
        m_structVentPanelProperties.ShowInfoHelper = True
        m_structVentPanelProperties.InfoHelperString = Language("PP_FeedCalibrationLowerTextRow1") & vbNewLine & Language("PP_FeedCalibrationLowerTextRow2") & vbNewLine & Language("PP_FeedCalibrationLowerTextRow3") & vbNewLine
    End Sub

End Class
