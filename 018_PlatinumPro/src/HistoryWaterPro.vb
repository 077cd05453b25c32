''' <summary>
''' Prepares the water-history grid on top of the inherited HistoryWater table. It centers the data
''' columns and gives them numbered, localized headers, with a layout chosen by Table_Version.
''' Column 0 becomes a frozen key column and the grid is made read-only; any failure is logged and
''' returns False.
''' </summary>
Public Class HistoryWaterPro
    Inherits HistoryWater


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Try
            Dim i As Integer


            Select Case Table_Version
                Case 1, 2
                    ' Column i gets header key i - 1 (the subtraction runs before &), so with 10
                    ' names columns 1 to 8 get headers 0 to 7 and the last column is not touched.
                    For i = 1 To m_strListDBTableColumnsNames.Count - 2

                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("WaterHistoryColumnHeader_" & i - 1)
                    Next
            Case Else
                    ' Any other version has an extra column 1 labeled header 46, which shifts the
                    ' numbered headers right so that column 2 shows header 0.
                    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language("WaterHistoryColumnHeader_46")


                    For i = 2 To m_strListDBTableColumnsNames.Count - 2

                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("WaterHistoryColumnHeader_" & i - 2)
                    Next


            End Select

            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

            dg_display.TheDataGrid.Columns(0).HeaderText = m_strListLanguageColumnsNames(0)
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True
        Catch ex As Exception


            Call DalnoMex.Utilities.WriteErrorToFile("WaterHistoryPro", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False

        End Try

    End Function

End Class
