Namespace TablesDataSetTableAdapters
    
    Partial Public Class TableAdapterManager
        Inherits Global.System.ComponentModel.Component
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Function UpdateInsertedRows(ByVal dataSet As TablesDataSet, ByVal allAddedRows As Global.System.Collections.Generic.List(Of Global.System.Data.DataRow)) As Integer
            Dim result As Integer = 0
            If (Not (Me.__2_0702TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0702.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0702TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0807TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0807.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0807TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0805_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0805_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0805_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0805TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0805.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0805TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0804TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0804.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0804TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0802TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0802.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0802TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0707TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0707.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0707TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0704TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0704.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0704TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0807_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0807_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0807_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0702TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0702.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0702TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0807TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0807.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0807TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0805_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0805_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0805_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0805TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0805.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0805TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0804_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0804_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0804_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0804TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0804.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0804TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0802TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0802.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0802TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0707_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0707_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0707_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0807_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0807_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0807_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0707TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0707.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0707TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0808TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0808.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0808TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__4_070101TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._4_070101.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__4_070101TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me._sensorTypeTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet.SensorType.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me._sensorTypeTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me._saveAndLoadAvailabelTypesTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet.SaveAndLoadAvailabelTypes.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me._saveAndLoadAvailabelTypesTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me._saveAndLoadTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet.SaveAndLoad.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me._saveAndLoadTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me._paste_ErrorsTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet.Paste_Errors.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me._paste_ErrorsTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__8_0704TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._8_0704.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__8_0704TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_9_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_9_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_9_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_8_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_8_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_8_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__31_0808_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._31_0808_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__31_0808_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_7_010301TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_7_010301.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_7_010301TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_5_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_5_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_5_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_2_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_2_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_2_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_1_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_1_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_1_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_020204TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_020204.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_020204TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_0_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_0_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_0_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__5_050102TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._5_050102.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__5_050102TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__4_070102TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._4_070102.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__4_070102TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__61_6_010201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._61_6_010201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__61_6_010201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0704_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0704_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0704_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0704TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0704.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0704TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__30_0702TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._30_0702.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__30_0702TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030201TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030201.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030201TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030101TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030101.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030101TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030000TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030000.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030000TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_022316TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_022316.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_022316TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0808_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0808_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0808_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0808TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0808.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0808TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0807_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0807_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0807_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030301TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030301.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030301TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0807TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0807.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0807TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0806TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0806.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0806TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0805TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0805.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0805TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0804TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0804.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0804TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0802TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0802.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0802TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0707_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0707_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0707_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0707TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0707.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0707TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0704TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0704.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0704TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__2_0806_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._2_0806_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__2_0806_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030305TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030305.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030305TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030400TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030400.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030400TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030400_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030400_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030400_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0807TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0807.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0807TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0805TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0805.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0805TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0804TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0804.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0804TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0802TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0802.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0802TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0707TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0707.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0707TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0704TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0704.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0704TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__3_0702TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._3_0702.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__3_0702TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__28_028309TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._28_028309.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__28_028309TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__28_028305TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._28_028305.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__28_028305TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__28_028303TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._28_028303.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__28_028303TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_230700TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_230700.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_230700TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_040600_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_040600_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_040600_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_040600TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_040600.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_040600TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_040500_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_040500_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_040500_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_040500TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_040500.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_040500TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030600_SensorsTableTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030600_SensorsTable.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030600_SensorsTableTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me.__23_030600TableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet._23_030600.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me.__23_030600TableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me._sensorUnitsTypeTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet.SensorUnitsType.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me._sensorUnitsTypeTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            If (Not (Me._unitsTableAdapter) Is Nothing) Then
                Dim updatedRows() As Global.System.Data.DataRow = dataSet.Units.Select(Nothing, Nothing, Global.System.Data.DataViewRowState.Added)
                If ((Not (updatedRows) Is Nothing)  _
                            AndAlso (0 < updatedRows.Length)) Then
                    result = (result + Me._unitsTableAdapter.Update(updatedRows))
                    allAddedRows.AddRange(updatedRows)
                End If
            End If
            Return result
        End Function
        
    End Class
    
End Namespace
