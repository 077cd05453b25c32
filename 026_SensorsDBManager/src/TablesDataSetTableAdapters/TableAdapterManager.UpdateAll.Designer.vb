Namespace TablesDataSetTableAdapters
    
    Partial Public Class TableAdapterManager
        Inherits Global.System.ComponentModel.Component
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overridable Function UpdateAll(ByVal dataSet As TablesDataSet) As Integer
            If (dataSet Is Nothing) Then
                Throw New Global.System.ArgumentNullException("dataSet")
            End If
            If (dataSet.HasChanges = false) Then
                Return 0
            End If
            If ((Not (Me.__2_0702TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0702TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0704TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0704TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0707TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0707TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0707_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0707_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0802TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0802TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0804TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0804TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0805TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0805TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0806TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0806TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0806_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0806_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0807TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0807TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0807_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0807_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0808TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0808TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__2_0808_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__2_0808_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_022316TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_022316TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030000TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030000TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030101TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030101TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030301TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030301TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030305TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030305TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030400TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030400TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030400_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030400_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030600TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030600TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_030600_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_030600_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_040500TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_040500TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_040500_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_040500_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_040600TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_040600TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_040600_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_040600_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__23_230700TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__23_230700TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__28_028303TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__28_028303TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__28_028305TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__28_028305TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__28_028309TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__28_028309TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0702TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0702TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0704TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0704TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0707TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0707TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0802TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0802TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0804TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0804TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0805TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0805TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__3_0807TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__3_0807TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0702TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0702TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0704TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0704TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0704_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0704_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0707TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0707TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0707_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0707_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0802TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0802TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0804TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0804TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0804_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0804_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0805TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0805TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0805_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0805_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0807TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0807TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__30_0807_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__30_0807_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0702TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0702TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0704TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0704TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0707TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0707TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0802TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0802TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0804TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0804TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0805TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0805TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0805_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0805_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0807TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0807TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0807_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0807_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0808TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0808TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__31_0808_SensorsTableTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__31_0808_SensorsTableTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__4_070101TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__4_070101TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__4_070102TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__4_070102TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__5_050102TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__5_050102TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_0_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_0_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_020204TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_020204TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_1_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_1_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_2_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_2_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_5_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_5_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_6_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_6_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_7_010301TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_7_010301TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_8_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_8_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__61_9_010201TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__61_9_010201TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me.__8_0704TableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me.__8_0704TableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me._paste_ErrorsTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me._paste_ErrorsTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me._saveAndLoadTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me._saveAndLoadTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me._saveAndLoadAvailabelTypesTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me._saveAndLoadAvailabelTypesTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me._sensorTypeTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me._sensorTypeTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me._sensorUnitsTypeTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me._sensorUnitsTypeTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            If ((Not (Me._unitsTableAdapter) Is Nothing)  _
                        AndAlso (Not (Me.MatchTableAdapterConnection(Me._unitsTableAdapter.Connection)) = true)) Then
                Throw New Global.System.ArgumentException("All TableAdapters managed by a TableAdapterManager must use the same connection s"& _ 
                        "tring.")
            End If
            Dim workConnection As Global.System.Data.IDbConnection = Me.Connection
            If (workConnection Is Nothing) Then
                Throw New Global.System.ApplicationException("TableAdapterManager contains no connection information. Set each TableAdapterMana"& _ 
                        "ger TableAdapter property to a valid TableAdapter instance.")
            End If
            Dim workConnOpened As Boolean = false
            If ((CType((workConnection.State And Global.System.Data.ConnectionState.Broken),Global.System.Data.ConnectionState) _
                        = Global.System.Data.ConnectionState.Broken) _
                        = true) Then
                workConnection.Close
            End If
            If (workConnection.State = Global.System.Data.ConnectionState.Closed) Then
                workConnection.Open
                workConnOpened = true
            End If
            Dim workTransaction As Global.System.Data.IDbTransaction = workConnection.BeginTransaction
            If (workTransaction Is Nothing) Then
                Throw New Global.System.ApplicationException("The transaction cannot begin. The current data connection does not support transa"& _ 
                        "ctions or the current state is not allowing the transaction to begin.")
            End If
            Dim allChangedRows As Global.System.Collections.Generic.List(Of Global.System.Data.DataRow) = New Global.System.Collections.Generic.List(Of Global.System.Data.DataRow)
            Dim allAddedRows As Global.System.Collections.Generic.List(Of Global.System.Data.DataRow) = New Global.System.Collections.Generic.List(Of Global.System.Data.DataRow)
            Dim adaptersWithAcceptChangesDuringUpdate As Global.System.Collections.Generic.List(Of Global.System.Data.Common.DataAdapter) = New Global.System.Collections.Generic.List(Of Global.System.Data.Common.DataAdapter)
            Dim revertConnections As Global.System.Collections.Generic.Dictionary(Of Object, Global.System.Data.IDbConnection) = New Global.System.Collections.Generic.Dictionary(Of Object, Global.System.Data.IDbConnection)
            Dim result As Integer = 0
            Dim backupDataSet As Global.System.Data.DataSet = Nothing
            If Me.BackupDataSetBeforeUpdate Then
                backupDataSet = New Global.System.Data.DataSet
                backupDataSet.Merge(dataSet)
            End If
            Try 
                '---- Prepare for update -----------
                '
                If (Not (Me.__2_0702TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0702TableAdapter, Me.__2_0702TableAdapter.Connection)
                    Me.__2_0702TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0702TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0702TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0702TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0702TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0704TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0704TableAdapter, Me.__2_0704TableAdapter.Connection)
                    Me.__2_0704TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0704TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0704TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0704TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0704TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0707TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0707TableAdapter, Me.__2_0707TableAdapter.Connection)
                    Me.__2_0707TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0707TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0707TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0707TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0707TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0707_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0707_SensorsTableTableAdapter, Me.__2_0707_SensorsTableTableAdapter.Connection)
                    Me.__2_0707_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0707_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0707_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0707_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0707_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0802TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0802TableAdapter, Me.__2_0802TableAdapter.Connection)
                    Me.__2_0802TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0802TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0802TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0802TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0802TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0804TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0804TableAdapter, Me.__2_0804TableAdapter.Connection)
                    Me.__2_0804TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0804TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0804TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0804TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0804TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0805TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0805TableAdapter, Me.__2_0805TableAdapter.Connection)
                    Me.__2_0805TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0805TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0805TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0805TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0805TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0806TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0806TableAdapter, Me.__2_0806TableAdapter.Connection)
                    Me.__2_0806TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0806TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0806TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0806TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0806TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0806_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0806_SensorsTableTableAdapter, Me.__2_0806_SensorsTableTableAdapter.Connection)
                    Me.__2_0806_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0806_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0806_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0806_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0806_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0807TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0807TableAdapter, Me.__2_0807TableAdapter.Connection)
                    Me.__2_0807TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0807TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0807TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0807TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0807TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0807_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0807_SensorsTableTableAdapter, Me.__2_0807_SensorsTableTableAdapter.Connection)
                    Me.__2_0807_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0807_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0807_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0807_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0807_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0808TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0808TableAdapter, Me.__2_0808TableAdapter.Connection)
                    Me.__2_0808TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0808TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0808TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0808TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0808TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__2_0808_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__2_0808_SensorsTableTableAdapter, Me.__2_0808_SensorsTableTableAdapter.Connection)
                    Me.__2_0808_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0808_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__2_0808_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__2_0808_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__2_0808_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_022316TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_022316TableAdapter, Me.__23_022316TableAdapter.Connection)
                    Me.__23_022316TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_022316TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_022316TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_022316TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_022316TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030000TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030000TableAdapter, Me.__23_030000TableAdapter.Connection)
                    Me.__23_030000TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030000TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030000TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030000TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030000TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030101TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030101TableAdapter, Me.__23_030101TableAdapter.Connection)
                    Me.__23_030101TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030101TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030101TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030101TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030101TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030201TableAdapter, Me.__23_030201TableAdapter.Connection)
                    Me.__23_030201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030301TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030301TableAdapter, Me.__23_030301TableAdapter.Connection)
                    Me.__23_030301TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030301TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030301TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030301TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030301TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030305TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030305TableAdapter, Me.__23_030305TableAdapter.Connection)
                    Me.__23_030305TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030305TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030305TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030305TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030305TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030400TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030400TableAdapter, Me.__23_030400TableAdapter.Connection)
                    Me.__23_030400TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030400TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030400TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030400TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030400TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030400_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030400_SensorsTableTableAdapter, Me.__23_030400_SensorsTableTableAdapter.Connection)
                    Me.__23_030400_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030400_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030400_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030400_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030400_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030600TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030600TableAdapter, Me.__23_030600TableAdapter.Connection)
                    Me.__23_030600TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030600TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030600TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030600TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030600TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_030600_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_030600_SensorsTableTableAdapter, Me.__23_030600_SensorsTableTableAdapter.Connection)
                    Me.__23_030600_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030600_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_030600_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_030600_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_030600_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_040500TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_040500TableAdapter, Me.__23_040500TableAdapter.Connection)
                    Me.__23_040500TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040500TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_040500TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_040500TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_040500TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_040500_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_040500_SensorsTableTableAdapter, Me.__23_040500_SensorsTableTableAdapter.Connection)
                    Me.__23_040500_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040500_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_040500_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_040500_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_040500_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_040600TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_040600TableAdapter, Me.__23_040600TableAdapter.Connection)
                    Me.__23_040600TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040600TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_040600TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_040600TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_040600TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_040600_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_040600_SensorsTableTableAdapter, Me.__23_040600_SensorsTableTableAdapter.Connection)
                    Me.__23_040600_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040600_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_040600_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_040600_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_040600_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__23_230700TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__23_230700TableAdapter, Me.__23_230700TableAdapter.Connection)
                    Me.__23_230700TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_230700TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__23_230700TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__23_230700TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__23_230700TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__28_028303TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__28_028303TableAdapter, Me.__28_028303TableAdapter.Connection)
                    Me.__28_028303TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__28_028303TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__28_028303TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__28_028303TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__28_028303TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__28_028305TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__28_028305TableAdapter, Me.__28_028305TableAdapter.Connection)
                    Me.__28_028305TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__28_028305TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__28_028305TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__28_028305TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__28_028305TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__28_028309TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__28_028309TableAdapter, Me.__28_028309TableAdapter.Connection)
                    Me.__28_028309TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__28_028309TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__28_028309TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__28_028309TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__28_028309TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0702TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0702TableAdapter, Me.__3_0702TableAdapter.Connection)
                    Me.__3_0702TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0702TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0702TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0702TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0702TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0704TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0704TableAdapter, Me.__3_0704TableAdapter.Connection)
                    Me.__3_0704TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0704TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0704TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0704TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0704TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0707TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0707TableAdapter, Me.__3_0707TableAdapter.Connection)
                    Me.__3_0707TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0707TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0707TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0707TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0707TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0802TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0802TableAdapter, Me.__3_0802TableAdapter.Connection)
                    Me.__3_0802TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0802TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0802TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0802TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0802TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0804TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0804TableAdapter, Me.__3_0804TableAdapter.Connection)
                    Me.__3_0804TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0804TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0804TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0804TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0804TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0805TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0805TableAdapter, Me.__3_0805TableAdapter.Connection)
                    Me.__3_0805TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0805TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0805TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0805TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0805TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__3_0807TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__3_0807TableAdapter, Me.__3_0807TableAdapter.Connection)
                    Me.__3_0807TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0807TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__3_0807TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__3_0807TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__3_0807TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0702TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0702TableAdapter, Me.__30_0702TableAdapter.Connection)
                    Me.__30_0702TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0702TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0702TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0702TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0702TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0704TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0704TableAdapter, Me.__30_0704TableAdapter.Connection)
                    Me.__30_0704TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0704TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0704TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0704TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0704TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0704_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0704_SensorsTableTableAdapter, Me.__30_0704_SensorsTableTableAdapter.Connection)
                    Me.__30_0704_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0704_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0704_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0704_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0704_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0707TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0707TableAdapter, Me.__30_0707TableAdapter.Connection)
                    Me.__30_0707TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0707TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0707TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0707TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0707TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0707_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0707_SensorsTableTableAdapter, Me.__30_0707_SensorsTableTableAdapter.Connection)
                    Me.__30_0707_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0707_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0707_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0707_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0707_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0802TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0802TableAdapter, Me.__30_0802TableAdapter.Connection)
                    Me.__30_0802TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0802TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0802TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0802TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0802TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0804TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0804TableAdapter, Me.__30_0804TableAdapter.Connection)
                    Me.__30_0804TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0804TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0804TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0804TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0804TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0804_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0804_SensorsTableTableAdapter, Me.__30_0804_SensorsTableTableAdapter.Connection)
                    Me.__30_0804_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0804_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0804_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0804_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0804_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0805TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0805TableAdapter, Me.__30_0805TableAdapter.Connection)
                    Me.__30_0805TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0805TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0805TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0805TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0805TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0805_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0805_SensorsTableTableAdapter, Me.__30_0805_SensorsTableTableAdapter.Connection)
                    Me.__30_0805_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0805_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0805_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0805_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0805_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0807TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0807TableAdapter, Me.__30_0807TableAdapter.Connection)
                    Me.__30_0807TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0807TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0807TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0807TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0807TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__30_0807_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__30_0807_SensorsTableTableAdapter, Me.__30_0807_SensorsTableTableAdapter.Connection)
                    Me.__30_0807_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0807_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__30_0807_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__30_0807_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__30_0807_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0702TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0702TableAdapter, Me.__31_0702TableAdapter.Connection)
                    Me.__31_0702TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0702TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0702TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0702TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0702TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0704TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0704TableAdapter, Me.__31_0704TableAdapter.Connection)
                    Me.__31_0704TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0704TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0704TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0704TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0704TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0707TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0707TableAdapter, Me.__31_0707TableAdapter.Connection)
                    Me.__31_0707TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0707TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0707TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0707TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0707TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0802TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0802TableAdapter, Me.__31_0802TableAdapter.Connection)
                    Me.__31_0802TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0802TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0802TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0802TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0802TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0804TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0804TableAdapter, Me.__31_0804TableAdapter.Connection)
                    Me.__31_0804TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0804TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0804TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0804TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0804TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0805TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0805TableAdapter, Me.__31_0805TableAdapter.Connection)
                    Me.__31_0805TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0805TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0805TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0805TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0805TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0805_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0805_SensorsTableTableAdapter, Me.__31_0805_SensorsTableTableAdapter.Connection)
                    Me.__31_0805_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0805_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0805_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0805_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0805_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0807TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0807TableAdapter, Me.__31_0807TableAdapter.Connection)
                    Me.__31_0807TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0807TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0807TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0807TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0807TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0807_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0807_SensorsTableTableAdapter, Me.__31_0807_SensorsTableTableAdapter.Connection)
                    Me.__31_0807_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0807_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0807_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0807_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0807_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0808TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0808TableAdapter, Me.__31_0808TableAdapter.Connection)
                    Me.__31_0808TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0808TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0808TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0808TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0808TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__31_0808_SensorsTableTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__31_0808_SensorsTableTableAdapter, Me.__31_0808_SensorsTableTableAdapter.Connection)
                    Me.__31_0808_SensorsTableTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0808_SensorsTableTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__31_0808_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__31_0808_SensorsTableTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__31_0808_SensorsTableTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__4_070101TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__4_070101TableAdapter, Me.__4_070101TableAdapter.Connection)
                    Me.__4_070101TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__4_070101TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__4_070101TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__4_070101TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__4_070101TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__4_070102TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__4_070102TableAdapter, Me.__4_070102TableAdapter.Connection)
                    Me.__4_070102TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__4_070102TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__4_070102TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__4_070102TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__4_070102TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__5_050102TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__5_050102TableAdapter, Me.__5_050102TableAdapter.Connection)
                    Me.__5_050102TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__5_050102TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__5_050102TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__5_050102TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__5_050102TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_0_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_0_010201TableAdapter, Me.__61_0_010201TableAdapter.Connection)
                    Me.__61_0_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_0_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_0_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_0_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_0_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_020204TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_020204TableAdapter, Me.__61_020204TableAdapter.Connection)
                    Me.__61_020204TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_020204TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_020204TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_020204TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_020204TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_1_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_1_010201TableAdapter, Me.__61_1_010201TableAdapter.Connection)
                    Me.__61_1_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_1_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_1_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_1_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_1_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_2_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_2_010201TableAdapter, Me.__61_2_010201TableAdapter.Connection)
                    Me.__61_2_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_2_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_2_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_2_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_2_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_5_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_5_010201TableAdapter, Me.__61_5_010201TableAdapter.Connection)
                    Me.__61_5_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_5_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_5_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_5_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_5_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_6_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_6_010201TableAdapter, Me.__61_6_010201TableAdapter.Connection)
                    Me.__61_6_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_6_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_6_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_6_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_6_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_7_010301TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_7_010301TableAdapter, Me.__61_7_010301TableAdapter.Connection)
                    Me.__61_7_010301TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_7_010301TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_7_010301TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_7_010301TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_7_010301TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_8_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_8_010201TableAdapter, Me.__61_8_010201TableAdapter.Connection)
                    Me.__61_8_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_8_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_8_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_8_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_8_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__61_9_010201TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__61_9_010201TableAdapter, Me.__61_9_010201TableAdapter.Connection)
                    Me.__61_9_010201TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_9_010201TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__61_9_010201TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__61_9_010201TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__61_9_010201TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me.__8_0704TableAdapter) Is Nothing) Then
                    revertConnections.Add(Me.__8_0704TableAdapter, Me.__8_0704TableAdapter.Connection)
                    Me.__8_0704TableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me.__8_0704TableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me.__8_0704TableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me.__8_0704TableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me.__8_0704TableAdapter.Adapter)
                    End If
                End If
                If (Not (Me._paste_ErrorsTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me._paste_ErrorsTableAdapter, Me._paste_ErrorsTableAdapter.Connection)
                    Me._paste_ErrorsTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me._paste_ErrorsTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me._paste_ErrorsTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me._paste_ErrorsTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me._paste_ErrorsTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me._saveAndLoadTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me._saveAndLoadTableAdapter, Me._saveAndLoadTableAdapter.Connection)
                    Me._saveAndLoadTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me._saveAndLoadTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me._saveAndLoadTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me._saveAndLoadTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me._saveAndLoadTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me._saveAndLoadAvailabelTypesTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me._saveAndLoadAvailabelTypesTableAdapter, Me._saveAndLoadAvailabelTypesTableAdapter.Connection)
                    Me._saveAndLoadAvailabelTypesTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me._saveAndLoadAvailabelTypesTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me._saveAndLoadAvailabelTypesTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me._saveAndLoadAvailabelTypesTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me._saveAndLoadAvailabelTypesTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me._sensorTypeTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me._sensorTypeTableAdapter, Me._sensorTypeTableAdapter.Connection)
                    Me._sensorTypeTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me._sensorTypeTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me._sensorTypeTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me._sensorTypeTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me._sensorTypeTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me._sensorUnitsTypeTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me._sensorUnitsTypeTableAdapter, Me._sensorUnitsTypeTableAdapter.Connection)
                    Me._sensorUnitsTypeTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me._sensorUnitsTypeTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me._sensorUnitsTypeTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me._sensorUnitsTypeTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me._sensorUnitsTypeTableAdapter.Adapter)
                    End If
                End If
                If (Not (Me._unitsTableAdapter) Is Nothing) Then
                    revertConnections.Add(Me._unitsTableAdapter, Me._unitsTableAdapter.Connection)
                    Me._unitsTableAdapter.Connection = CType(workConnection,Global.System.Data.OleDb.OleDbConnection)
                    Me._unitsTableAdapter.Transaction = CType(workTransaction,Global.System.Data.OleDb.OleDbTransaction)
                    If Me._unitsTableAdapter.Adapter.AcceptChangesDuringUpdate Then
                        Me._unitsTableAdapter.Adapter.AcceptChangesDuringUpdate = false
                        adaptersWithAcceptChangesDuringUpdate.Add(Me._unitsTableAdapter.Adapter)
                    End If
                End If
                '
                '---- Perform updates -----------
                '
                If (Me.UpdateOrder = UpdateOrderOption.UpdateInsertDelete) Then
                    result = (result + Me.UpdateUpdatedRows(dataSet, allChangedRows, allAddedRows))
                    result = (result + Me.UpdateInsertedRows(dataSet, allAddedRows))
                Else
                    result = (result + Me.UpdateInsertedRows(dataSet, allAddedRows))
                    result = (result + Me.UpdateUpdatedRows(dataSet, allChangedRows, allAddedRows))
                End If
                result = (result + Me.UpdateDeletedRows(dataSet, allChangedRows))
                '
                '---- Commit updates -----------
                '
                workTransaction.Commit
                If (0 < allAddedRows.Count) Then
                    Dim rows((allAddedRows.Count) - 1) As Global.System.Data.DataRow
                    allAddedRows.CopyTo(rows)
                    For Each row As Global.System.Data.DataRow In rows
                        row.AcceptChanges
                    Next
                End If
                If (0 < allChangedRows.Count) Then
                    Dim rows((allChangedRows.Count) - 1) As Global.System.Data.DataRow
                    allChangedRows.CopyTo(rows)
                    For Each row As Global.System.Data.DataRow In rows
                        row.AcceptChanges
                    Next
                End If
            Catch ex As Global.System.Exception
                workTransaction.Rollback
                '---- Restore the dataset -----------
                If Me.BackupDataSetBeforeUpdate Then
                    dataSet.Clear
                    dataSet.Merge(backupDataSet)
                Else
                    If (0 < allAddedRows.Count) Then
                        Dim rows((allAddedRows.Count) - 1) As Global.System.Data.DataRow
                        allAddedRows.CopyTo(rows)
                        For Each row As Global.System.Data.DataRow In rows
                            row.AcceptChanges
                            row.SetAdded
                        Next
                    End If
                End If
                Throw ex
            Finally
                If workConnOpened Then
                    workConnection.Close
                End If
                If (Not (Me.__2_0702TableAdapter) Is Nothing) Then
                    Me.__2_0702TableAdapter.Connection = CType(revertConnections(Me.__2_0702TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0702TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0704TableAdapter) Is Nothing) Then
                    Me.__2_0704TableAdapter.Connection = CType(revertConnections(Me.__2_0704TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0704TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0707TableAdapter) Is Nothing) Then
                    Me.__2_0707TableAdapter.Connection = CType(revertConnections(Me.__2_0707TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0707TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0707_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__2_0707_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__2_0707_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0707_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0802TableAdapter) Is Nothing) Then
                    Me.__2_0802TableAdapter.Connection = CType(revertConnections(Me.__2_0802TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0802TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0804TableAdapter) Is Nothing) Then
                    Me.__2_0804TableAdapter.Connection = CType(revertConnections(Me.__2_0804TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0804TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0805TableAdapter) Is Nothing) Then
                    Me.__2_0805TableAdapter.Connection = CType(revertConnections(Me.__2_0805TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0805TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0806TableAdapter) Is Nothing) Then
                    Me.__2_0806TableAdapter.Connection = CType(revertConnections(Me.__2_0806TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0806TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0806_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__2_0806_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__2_0806_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0806_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0807TableAdapter) Is Nothing) Then
                    Me.__2_0807TableAdapter.Connection = CType(revertConnections(Me.__2_0807TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0807TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0807_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__2_0807_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__2_0807_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0807_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0808TableAdapter) Is Nothing) Then
                    Me.__2_0808TableAdapter.Connection = CType(revertConnections(Me.__2_0808TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0808TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__2_0808_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__2_0808_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__2_0808_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__2_0808_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_022316TableAdapter) Is Nothing) Then
                    Me.__23_022316TableAdapter.Connection = CType(revertConnections(Me.__23_022316TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_022316TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030000TableAdapter) Is Nothing) Then
                    Me.__23_030000TableAdapter.Connection = CType(revertConnections(Me.__23_030000TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030000TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030101TableAdapter) Is Nothing) Then
                    Me.__23_030101TableAdapter.Connection = CType(revertConnections(Me.__23_030101TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030101TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030201TableAdapter) Is Nothing) Then
                    Me.__23_030201TableAdapter.Connection = CType(revertConnections(Me.__23_030201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030301TableAdapter) Is Nothing) Then
                    Me.__23_030301TableAdapter.Connection = CType(revertConnections(Me.__23_030301TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030301TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030305TableAdapter) Is Nothing) Then
                    Me.__23_030305TableAdapter.Connection = CType(revertConnections(Me.__23_030305TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030305TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030400TableAdapter) Is Nothing) Then
                    Me.__23_030400TableAdapter.Connection = CType(revertConnections(Me.__23_030400TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030400TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030400_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__23_030400_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__23_030400_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030400_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030600TableAdapter) Is Nothing) Then
                    Me.__23_030600TableAdapter.Connection = CType(revertConnections(Me.__23_030600TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030600TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_030600_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__23_030600_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__23_030600_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_030600_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_040500TableAdapter) Is Nothing) Then
                    Me.__23_040500TableAdapter.Connection = CType(revertConnections(Me.__23_040500TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040500TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_040500_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__23_040500_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__23_040500_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040500_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_040600TableAdapter) Is Nothing) Then
                    Me.__23_040600TableAdapter.Connection = CType(revertConnections(Me.__23_040600TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040600TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_040600_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__23_040600_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__23_040600_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_040600_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__23_230700TableAdapter) Is Nothing) Then
                    Me.__23_230700TableAdapter.Connection = CType(revertConnections(Me.__23_230700TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__23_230700TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__28_028303TableAdapter) Is Nothing) Then
                    Me.__28_028303TableAdapter.Connection = CType(revertConnections(Me.__28_028303TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__28_028303TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__28_028305TableAdapter) Is Nothing) Then
                    Me.__28_028305TableAdapter.Connection = CType(revertConnections(Me.__28_028305TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__28_028305TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__28_028309TableAdapter) Is Nothing) Then
                    Me.__28_028309TableAdapter.Connection = CType(revertConnections(Me.__28_028309TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__28_028309TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0702TableAdapter) Is Nothing) Then
                    Me.__3_0702TableAdapter.Connection = CType(revertConnections(Me.__3_0702TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0702TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0704TableAdapter) Is Nothing) Then
                    Me.__3_0704TableAdapter.Connection = CType(revertConnections(Me.__3_0704TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0704TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0707TableAdapter) Is Nothing) Then
                    Me.__3_0707TableAdapter.Connection = CType(revertConnections(Me.__3_0707TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0707TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0802TableAdapter) Is Nothing) Then
                    Me.__3_0802TableAdapter.Connection = CType(revertConnections(Me.__3_0802TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0802TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0804TableAdapter) Is Nothing) Then
                    Me.__3_0804TableAdapter.Connection = CType(revertConnections(Me.__3_0804TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0804TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0805TableAdapter) Is Nothing) Then
                    Me.__3_0805TableAdapter.Connection = CType(revertConnections(Me.__3_0805TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0805TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__3_0807TableAdapter) Is Nothing) Then
                    Me.__3_0807TableAdapter.Connection = CType(revertConnections(Me.__3_0807TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__3_0807TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0702TableAdapter) Is Nothing) Then
                    Me.__30_0702TableAdapter.Connection = CType(revertConnections(Me.__30_0702TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0702TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0704TableAdapter) Is Nothing) Then
                    Me.__30_0704TableAdapter.Connection = CType(revertConnections(Me.__30_0704TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0704TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0704_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__30_0704_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__30_0704_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0704_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0707TableAdapter) Is Nothing) Then
                    Me.__30_0707TableAdapter.Connection = CType(revertConnections(Me.__30_0707TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0707TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0707_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__30_0707_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__30_0707_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0707_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0802TableAdapter) Is Nothing) Then
                    Me.__30_0802TableAdapter.Connection = CType(revertConnections(Me.__30_0802TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0802TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0804TableAdapter) Is Nothing) Then
                    Me.__30_0804TableAdapter.Connection = CType(revertConnections(Me.__30_0804TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0804TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0804_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__30_0804_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__30_0804_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0804_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0805TableAdapter) Is Nothing) Then
                    Me.__30_0805TableAdapter.Connection = CType(revertConnections(Me.__30_0805TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0805TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0805_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__30_0805_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__30_0805_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0805_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0807TableAdapter) Is Nothing) Then
                    Me.__30_0807TableAdapter.Connection = CType(revertConnections(Me.__30_0807TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0807TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__30_0807_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__30_0807_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__30_0807_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__30_0807_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0702TableAdapter) Is Nothing) Then
                    Me.__31_0702TableAdapter.Connection = CType(revertConnections(Me.__31_0702TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0702TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0704TableAdapter) Is Nothing) Then
                    Me.__31_0704TableAdapter.Connection = CType(revertConnections(Me.__31_0704TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0704TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0707TableAdapter) Is Nothing) Then
                    Me.__31_0707TableAdapter.Connection = CType(revertConnections(Me.__31_0707TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0707TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0802TableAdapter) Is Nothing) Then
                    Me.__31_0802TableAdapter.Connection = CType(revertConnections(Me.__31_0802TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0802TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0804TableAdapter) Is Nothing) Then
                    Me.__31_0804TableAdapter.Connection = CType(revertConnections(Me.__31_0804TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0804TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0805TableAdapter) Is Nothing) Then
                    Me.__31_0805TableAdapter.Connection = CType(revertConnections(Me.__31_0805TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0805TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0805_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__31_0805_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__31_0805_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0805_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0807TableAdapter) Is Nothing) Then
                    Me.__31_0807TableAdapter.Connection = CType(revertConnections(Me.__31_0807TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0807TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0807_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__31_0807_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__31_0807_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0807_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0808TableAdapter) Is Nothing) Then
                    Me.__31_0808TableAdapter.Connection = CType(revertConnections(Me.__31_0808TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0808TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__31_0808_SensorsTableTableAdapter) Is Nothing) Then
                    Me.__31_0808_SensorsTableTableAdapter.Connection = CType(revertConnections(Me.__31_0808_SensorsTableTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__31_0808_SensorsTableTableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__4_070101TableAdapter) Is Nothing) Then
                    Me.__4_070101TableAdapter.Connection = CType(revertConnections(Me.__4_070101TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__4_070101TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__4_070102TableAdapter) Is Nothing) Then
                    Me.__4_070102TableAdapter.Connection = CType(revertConnections(Me.__4_070102TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__4_070102TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__5_050102TableAdapter) Is Nothing) Then
                    Me.__5_050102TableAdapter.Connection = CType(revertConnections(Me.__5_050102TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__5_050102TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_0_010201TableAdapter) Is Nothing) Then
                    Me.__61_0_010201TableAdapter.Connection = CType(revertConnections(Me.__61_0_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_0_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_020204TableAdapter) Is Nothing) Then
                    Me.__61_020204TableAdapter.Connection = CType(revertConnections(Me.__61_020204TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_020204TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_1_010201TableAdapter) Is Nothing) Then
                    Me.__61_1_010201TableAdapter.Connection = CType(revertConnections(Me.__61_1_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_1_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_2_010201TableAdapter) Is Nothing) Then
                    Me.__61_2_010201TableAdapter.Connection = CType(revertConnections(Me.__61_2_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_2_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_5_010201TableAdapter) Is Nothing) Then
                    Me.__61_5_010201TableAdapter.Connection = CType(revertConnections(Me.__61_5_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_5_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_6_010201TableAdapter) Is Nothing) Then
                    Me.__61_6_010201TableAdapter.Connection = CType(revertConnections(Me.__61_6_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_6_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_7_010301TableAdapter) Is Nothing) Then
                    Me.__61_7_010301TableAdapter.Connection = CType(revertConnections(Me.__61_7_010301TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_7_010301TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_8_010201TableAdapter) Is Nothing) Then
                    Me.__61_8_010201TableAdapter.Connection = CType(revertConnections(Me.__61_8_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_8_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__61_9_010201TableAdapter) Is Nothing) Then
                    Me.__61_9_010201TableAdapter.Connection = CType(revertConnections(Me.__61_9_010201TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__61_9_010201TableAdapter.Transaction = Nothing
                End If
                If (Not (Me.__8_0704TableAdapter) Is Nothing) Then
                    Me.__8_0704TableAdapter.Connection = CType(revertConnections(Me.__8_0704TableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me.__8_0704TableAdapter.Transaction = Nothing
                End If
                If (Not (Me._paste_ErrorsTableAdapter) Is Nothing) Then
                    Me._paste_ErrorsTableAdapter.Connection = CType(revertConnections(Me._paste_ErrorsTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me._paste_ErrorsTableAdapter.Transaction = Nothing
                End If
                If (Not (Me._saveAndLoadTableAdapter) Is Nothing) Then
                    Me._saveAndLoadTableAdapter.Connection = CType(revertConnections(Me._saveAndLoadTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me._saveAndLoadTableAdapter.Transaction = Nothing
                End If
                If (Not (Me._saveAndLoadAvailabelTypesTableAdapter) Is Nothing) Then
                    Me._saveAndLoadAvailabelTypesTableAdapter.Connection = CType(revertConnections(Me._saveAndLoadAvailabelTypesTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me._saveAndLoadAvailabelTypesTableAdapter.Transaction = Nothing
                End If
                If (Not (Me._sensorTypeTableAdapter) Is Nothing) Then
                    Me._sensorTypeTableAdapter.Connection = CType(revertConnections(Me._sensorTypeTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me._sensorTypeTableAdapter.Transaction = Nothing
                End If
                If (Not (Me._sensorUnitsTypeTableAdapter) Is Nothing) Then
                    Me._sensorUnitsTypeTableAdapter.Connection = CType(revertConnections(Me._sensorUnitsTypeTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me._sensorUnitsTypeTableAdapter.Transaction = Nothing
                End If
                If (Not (Me._unitsTableAdapter) Is Nothing) Then
                    Me._unitsTableAdapter.Connection = CType(revertConnections(Me._unitsTableAdapter),Global.System.Data.OleDb.OleDbConnection)
                    Me._unitsTableAdapter.Transaction = Nothing
                End If
                If (0 < adaptersWithAcceptChangesDuringUpdate.Count) Then
                    Dim adapters((adaptersWithAcceptChangesDuringUpdate.Count) - 1) As Global.System.Data.Common.DataAdapter
                    adaptersWithAcceptChangesDuringUpdate.CopyTo(adapters)
                    For Each adapter As Global.System.Data.Common.DataAdapter In adapters
                        adapter.AcceptChangesDuringUpdate = true
                    Next
                End If
            End Try
            Return result
        End Function
        
    End Class
    
End Namespace
