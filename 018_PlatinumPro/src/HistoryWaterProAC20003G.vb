''' <summary>
''' Lays out the water-history grid as two runs of numbered headers: a leading run starting at
''' header 0 and a trailing run starting at header 42. For any Table_Version other than 1 or 2,
''' column 1 is labeled header 46 and both runs start one column later. Column 0 is then frozen as a
''' read-only key column.
''' </summary>
Public Class HistoryWaterProAC20003G
    Inherits HistoryWater


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Try
            Dim i As Integer


            Select Case Table_Version
                Case 1, 2
                    ' For versions 1 and 2 with 12 names, this loop gives columns 1 to 6 headers 0
                    ' to 5, and the next loop gives columns 7 to 10 headers 42 to 45; column 11 is
                    ' left as it is.
                    For i = 1 To m_strListDBTableColumnsNames.Count - 6

                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("WaterHistoryColumnHeader_" & i - 1)
                    Next

                    For i = 7 To m_strListDBTableColumnsNames.Count - 2

                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("WaterHistoryColumnHeader_" & i + 35)
                    Next
                Case Else
                    ' Column 1 takes header 46, so both runs move one column right and their
                    ' offsets drop by one: with 13 names, columns 2 to 7 get headers 0 to 5 and
                    ' columns 8 to 11 get headers 42 to 45.
                    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language("WaterHistoryColumnHeader_46")


                    For i = 2 To m_strListDBTableColumnsNames.Count - 6

                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("WaterHistoryColumnHeader_" & i - 2)
                    Next

                    For i = 8 To m_strListDBTableColumnsNames.Count - 2

                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("WaterHistoryColumnHeader_" & i + 34)
                    Next

            End Select

            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

            dg_display.TheDataGrid.Columns(0).HeaderText = m_strListLanguageColumnsNames(0)
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True
        Catch ex As Exception


            ' The error is logged under the same source name as HistoryWaterPro, and False tells
            ' the caller the grid was not prepared.
            Call DalnoMex.Utilities.WriteErrorToFile("WaterHistoryPro", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False

        End Try

    End Function

End Class
