' Shows humidity readings and their factors for two input sensors and one output sensor in a
' read-only three-column grid. InitializeTable sets up the rows,
' ConvertDataFromStructureToDataTable fills them, and PrepareGridForDisplay then styles the grid.
Imports DalnoMex

Public Class HumidityFactor
    Inherits Ralsator.HumidityFactor

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' There are three slots, one for each label added below.
        ' ConvertDataFromStructureToDataTable reads this array by label position, so the two
        ' counts must stay equal.
        m_arrayIntHumidityFactor = New Short(3 - 1) {}

        ' Clearing first keeps the list at exactly these three labels, however often this method
        ' runs.
        m_listSensorText.Clear()
        m_listSensorText.AddRange(New String() {Language("PP_In") & " - 1", Language("PP_In") & " - 2", Language("PP_Out")})
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True

        For n As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(n) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Sensor")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Humidity")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Factor")

        ' The format {0:0} shows no decimals, so a value of 45.6 appears as 46.
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True

        For n As Integer = 0 To m_intTableTotalColumns - 1
            ' The factor cell of each sensor flagged not_exist is greyed, matching the
            ' placeholders written for it in ConvertDataFromStructureToDataTable.
            If m_arrayEnumHumiditySensorsStatus(n) = EXIST_STATUS.not_exist Then
                dg_display.TheDataGrid.Rows(n).Cells(2).Style.BackColor = Color.LightGray
            End If
        Next

        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For n As Integer = 0 To m_listSensorText.Count - 1
            dg_table.AddData(m_listSensorText.Item(n), n, 0)
        Next

        For n As Integer = 0 To m_listSensorText.Count - 1
            ' Only sensors that exist get a live reading and factor; the others show the localized
            ' n/a text and dashes.
            If m_arrayEnumHumiditySensorsStatus(n) = EXIST_STATUS.exist Then
                dg_table.AddData(m_objHumidityRead.HumidityRead(n), n, 1)
                dg_table.AddData(m_arrayIntHumidityFactor(n), n, 2)
            Else
                dg_table(n, 1) = Language("PP_na")
                dg_table(n, 2) = "- - -"
            End If
        Next

        MyBase.UpdateHelpArray(dg_table)
    End Sub

End Class
