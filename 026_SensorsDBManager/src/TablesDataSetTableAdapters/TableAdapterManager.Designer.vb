Option Strict Off
Option Explicit On

Namespace TablesDataSetTableAdapters
    
    Partial Public Class TableAdapterManager
        Inherits Global.System.ComponentModel.Component
        
        Private __2_0702TableAdapter As _2_0702TableAdapter
        
        Private __2_0704TableAdapter As _2_0704TableAdapter
        
        Private __2_0707TableAdapter As _2_0707TableAdapter
        
        Private __2_0707_SensorsTableTableAdapter As _2_0707_SensorsTableTableAdapter
        
        Private __2_0802TableAdapter As _2_0802TableAdapter
        
        Private __2_0804TableAdapter As _2_0804TableAdapter
        
        Private __2_0805TableAdapter As _2_0805TableAdapter
        
        Private __2_0806TableAdapter As _2_0806TableAdapter
        
        Private __2_0806_SensorsTableTableAdapter As _2_0806_SensorsTableTableAdapter
        
        Private __2_0807TableAdapter As _2_0807TableAdapter
        
        Private __2_0807_SensorsTableTableAdapter As _2_0807_SensorsTableTableAdapter
        
        Private __2_0808TableAdapter As _2_0808TableAdapter
        
        Private __2_0808_SensorsTableTableAdapter As _2_0808_SensorsTableTableAdapter
        
        Private __23_022316TableAdapter As _23_022316TableAdapter
        
        Private __23_030000TableAdapter As _23_030000TableAdapter
        
        Private __23_030101TableAdapter As _23_030101TableAdapter
        
        Private __23_030201TableAdapter As _23_030201TableAdapter
        
        Private __23_030301TableAdapter As _23_030301TableAdapter
        
        Private __23_030305TableAdapter As _23_030305TableAdapter
        
        Private __23_030400TableAdapter As _23_030400TableAdapter
        
        Private __23_030400_SensorsTableTableAdapter As _23_030400_SensorsTableTableAdapter
        
        Private __23_030600TableAdapter As _23_030600TableAdapter
        
        Private __23_030600_SensorsTableTableAdapter As _23_030600_SensorsTableTableAdapter
        
        Private __23_040500TableAdapter As _23_040500TableAdapter
        
        Private __23_040500_SensorsTableTableAdapter As _23_040500_SensorsTableTableAdapter
        
        Private __23_040600TableAdapter As _23_040600TableAdapter
        
        Private __23_040600_SensorsTableTableAdapter As _23_040600_SensorsTableTableAdapter
        
        Private __23_230700TableAdapter As _23_230700TableAdapter
        
        Private __28_028303TableAdapter As _28_028303TableAdapter
        
        Private __28_028305TableAdapter As _28_028305TableAdapter
        
        Private __28_028309TableAdapter As _28_028309TableAdapter
        
        Private __3_0702TableAdapter As _3_0702TableAdapter
        
        Private __3_0704TableAdapter As _3_0704TableAdapter
        
        Private __3_0707TableAdapter As _3_0707TableAdapter
        
        Private __3_0802TableAdapter As _3_0802TableAdapter
        
        Private __3_0804TableAdapter As _3_0804TableAdapter
        
        Private __3_0805TableAdapter As _3_0805TableAdapter
        
        Private __3_0807TableAdapter As _3_0807TableAdapter
        
        Private __30_0702TableAdapter As _30_0702TableAdapter
        
        Private __30_0704TableAdapter As _30_0704TableAdapter
        
        Private __30_0704_SensorsTableTableAdapter As _30_0704_SensorsTableTableAdapter
        
        Private __30_0707TableAdapter As _30_0707TableAdapter
        
        Private __30_0707_SensorsTableTableAdapter As _30_0707_SensorsTableTableAdapter
        
        Private __30_0802TableAdapter As _30_0802TableAdapter
        
        Private __30_0804TableAdapter As _30_0804TableAdapter
        
        Private __30_0804_SensorsTableTableAdapter As _30_0804_SensorsTableTableAdapter
        
        Private __30_0805TableAdapter As _30_0805TableAdapter
        
        Private __30_0805_SensorsTableTableAdapter As _30_0805_SensorsTableTableAdapter
        
        Private __30_0807TableAdapter As _30_0807TableAdapter
        
        Private __30_0807_SensorsTableTableAdapter As _30_0807_SensorsTableTableAdapter
        
        Private __31_0702TableAdapter As _31_0702TableAdapter
        
        Private __31_0704TableAdapter As _31_0704TableAdapter
        
        Private __31_0707TableAdapter As _31_0707TableAdapter
        
        Private __31_0802TableAdapter As _31_0802TableAdapter
        
        Private __31_0804TableAdapter As _31_0804TableAdapter
        
        Private __31_0805TableAdapter As _31_0805TableAdapter
        
        Private __31_0805_SensorsTableTableAdapter As _31_0805_SensorsTableTableAdapter
        
        Private __31_0807TableAdapter As _31_0807TableAdapter
        
        Private __31_0807_SensorsTableTableAdapter As _31_0807_SensorsTableTableAdapter
        
        Private __31_0808TableAdapter As _31_0808TableAdapter
        
        Private __31_0808_SensorsTableTableAdapter As _31_0808_SensorsTableTableAdapter
        
        Private __4_070101TableAdapter As _4_070101TableAdapter
        
        Private __4_070102TableAdapter As _4_070102TableAdapter
        
        Private __5_050102TableAdapter As _5_050102TableAdapter
        
        Private __61_0_010201TableAdapter As _61_0_010201TableAdapter
        
        Private __61_020204TableAdapter As _61_020204TableAdapter
        
        Private __61_1_010201TableAdapter As _61_1_010201TableAdapter
        
        Private __61_2_010201TableAdapter As _61_2_010201TableAdapter
        
        Private __61_5_010201TableAdapter As _61_5_010201TableAdapter
        
        Private __61_6_010201TableAdapter As _61_6_010201TableAdapter
        
        Private __61_7_010301TableAdapter As _61_7_010301TableAdapter
        
        Private __61_8_010201TableAdapter As _61_8_010201TableAdapter
        
        Private __61_9_010201TableAdapter As _61_9_010201TableAdapter
        
        Private __8_0704TableAdapter As _8_0704TableAdapter
        
        Private _paste_ErrorsTableAdapter As Paste_ErrorsTableAdapter
        
        Private _saveAndLoadTableAdapter As SaveAndLoadTableAdapter
        
        Private _saveAndLoadAvailabelTypesTableAdapter As SaveAndLoadAvailabelTypesTableAdapter
        
        Private _sensorTypeTableAdapter As SensorTypeTableAdapter
        
        Private _sensorUnitsTypeTableAdapter As SensorUnitsTypeTableAdapter
        
        Private _unitsTableAdapter As UnitsTableAdapter
        
        Private _connection As Global.System.Data.IDbConnection
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public Property Connection() As Global.System.Data.IDbConnection
            Get
                If (Not (Me._connection) Is Nothing) Then
                    Return Me._connection
                End If
                If ((Not (Me.__2_0702TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0702TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0702TableAdapter.Connection
                End If
                If ((Not (Me.__2_0704TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0704TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0704TableAdapter.Connection
                End If
                If ((Not (Me.__2_0707TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0707TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0707TableAdapter.Connection
                End If
                If ((Not (Me.__2_0707_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0707_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0707_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__2_0802TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0802TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0802TableAdapter.Connection
                End If
                If ((Not (Me.__2_0804TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0804TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0804TableAdapter.Connection
                End If
                If ((Not (Me.__2_0805TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0805TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0805TableAdapter.Connection
                End If
                If ((Not (Me.__2_0806TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0806TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0806TableAdapter.Connection
                End If
                If ((Not (Me.__2_0806_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0806_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0806_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__2_0807TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0807TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0807TableAdapter.Connection
                End If
                If ((Not (Me.__2_0807_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0807_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0807_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__2_0808TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0808TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0808TableAdapter.Connection
                End If
                If ((Not (Me.__2_0808_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__2_0808_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__2_0808_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__23_022316TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_022316TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_022316TableAdapter.Connection
                End If
                If ((Not (Me.__23_030000TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030000TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030000TableAdapter.Connection
                End If
                If ((Not (Me.__23_030101TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030101TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030101TableAdapter.Connection
                End If
                If ((Not (Me.__23_030201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030201TableAdapter.Connection
                End If
                If ((Not (Me.__23_030301TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030301TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030301TableAdapter.Connection
                End If
                If ((Not (Me.__23_030305TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030305TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030305TableAdapter.Connection
                End If
                If ((Not (Me.__23_030400TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030400TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030400TableAdapter.Connection
                End If
                If ((Not (Me.__23_030400_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030400_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030400_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__23_030600TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030600TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030600TableAdapter.Connection
                End If
                If ((Not (Me.__23_030600_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_030600_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_030600_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__23_040500TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_040500TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_040500TableAdapter.Connection
                End If
                If ((Not (Me.__23_040500_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_040500_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_040500_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__23_040600TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_040600TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_040600TableAdapter.Connection
                End If
                If ((Not (Me.__23_040600_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_040600_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_040600_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__23_230700TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__23_230700TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__23_230700TableAdapter.Connection
                End If
                If ((Not (Me.__28_028303TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__28_028303TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__28_028303TableAdapter.Connection
                End If
                If ((Not (Me.__28_028305TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__28_028305TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__28_028305TableAdapter.Connection
                End If
                If ((Not (Me.__28_028309TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__28_028309TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__28_028309TableAdapter.Connection
                End If
                If ((Not (Me.__3_0702TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0702TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0702TableAdapter.Connection
                End If
                If ((Not (Me.__3_0704TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0704TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0704TableAdapter.Connection
                End If
                If ((Not (Me.__3_0707TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0707TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0707TableAdapter.Connection
                End If
                If ((Not (Me.__3_0802TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0802TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0802TableAdapter.Connection
                End If
                If ((Not (Me.__3_0804TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0804TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0804TableAdapter.Connection
                End If
                If ((Not (Me.__3_0805TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0805TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0805TableAdapter.Connection
                End If
                If ((Not (Me.__3_0807TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__3_0807TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__3_0807TableAdapter.Connection
                End If
                If ((Not (Me.__30_0702TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0702TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0702TableAdapter.Connection
                End If
                If ((Not (Me.__30_0704TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0704TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0704TableAdapter.Connection
                End If
                If ((Not (Me.__30_0704_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0704_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0704_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__30_0707TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0707TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0707TableAdapter.Connection
                End If
                If ((Not (Me.__30_0707_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0707_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0707_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__30_0802TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0802TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0802TableAdapter.Connection
                End If
                If ((Not (Me.__30_0804TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0804TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0804TableAdapter.Connection
                End If
                If ((Not (Me.__30_0804_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0804_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0804_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__30_0805TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0805TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0805TableAdapter.Connection
                End If
                If ((Not (Me.__30_0805_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0805_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0805_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__30_0807TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0807TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0807TableAdapter.Connection
                End If
                If ((Not (Me.__30_0807_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__30_0807_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__30_0807_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__31_0702TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0702TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0702TableAdapter.Connection
                End If
                If ((Not (Me.__31_0704TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0704TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0704TableAdapter.Connection
                End If
                If ((Not (Me.__31_0707TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0707TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0707TableAdapter.Connection
                End If
                If ((Not (Me.__31_0802TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0802TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0802TableAdapter.Connection
                End If
                If ((Not (Me.__31_0804TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0804TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0804TableAdapter.Connection
                End If
                If ((Not (Me.__31_0805TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0805TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0805TableAdapter.Connection
                End If
                If ((Not (Me.__31_0805_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0805_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0805_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__31_0807TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0807TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0807TableAdapter.Connection
                End If
                If ((Not (Me.__31_0807_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0807_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0807_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__31_0808TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0808TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0808TableAdapter.Connection
                End If
                If ((Not (Me.__31_0808_SensorsTableTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__31_0808_SensorsTableTableAdapter.Connection) Is Nothing)) Then
                    Return Me.__31_0808_SensorsTableTableAdapter.Connection
                End If
                If ((Not (Me.__4_070101TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__4_070101TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__4_070101TableAdapter.Connection
                End If
                If ((Not (Me.__4_070102TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__4_070102TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__4_070102TableAdapter.Connection
                End If
                If ((Not (Me.__5_050102TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__5_050102TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__5_050102TableAdapter.Connection
                End If
                If ((Not (Me.__61_0_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_0_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_0_010201TableAdapter.Connection
                End If
                If ((Not (Me.__61_020204TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_020204TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_020204TableAdapter.Connection
                End If
                If ((Not (Me.__61_1_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_1_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_1_010201TableAdapter.Connection
                End If
                If ((Not (Me.__61_2_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_2_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_2_010201TableAdapter.Connection
                End If
                If ((Not (Me.__61_5_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_5_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_5_010201TableAdapter.Connection
                End If
                If ((Not (Me.__61_6_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_6_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_6_010201TableAdapter.Connection
                End If
                If ((Not (Me.__61_7_010301TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_7_010301TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_7_010301TableAdapter.Connection
                End If
                If ((Not (Me.__61_8_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_8_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_8_010201TableAdapter.Connection
                End If
                If ((Not (Me.__61_9_010201TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__61_9_010201TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__61_9_010201TableAdapter.Connection
                End If
                If ((Not (Me.__8_0704TableAdapter) Is Nothing)  _
                            AndAlso (Not (Me.__8_0704TableAdapter.Connection) Is Nothing)) Then
                    Return Me.__8_0704TableAdapter.Connection
                End If
                If ((Not (Me._paste_ErrorsTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me._paste_ErrorsTableAdapter.Connection) Is Nothing)) Then
                    Return Me._paste_ErrorsTableAdapter.Connection
                End If
                If ((Not (Me._saveAndLoadTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me._saveAndLoadTableAdapter.Connection) Is Nothing)) Then
                    Return Me._saveAndLoadTableAdapter.Connection
                End If
                If ((Not (Me._saveAndLoadAvailabelTypesTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me._saveAndLoadAvailabelTypesTableAdapter.Connection) Is Nothing)) Then
                    Return Me._saveAndLoadAvailabelTypesTableAdapter.Connection
                End If
                If ((Not (Me._sensorTypeTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me._sensorTypeTableAdapter.Connection) Is Nothing)) Then
                    Return Me._sensorTypeTableAdapter.Connection
                End If
                If ((Not (Me._sensorUnitsTypeTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me._sensorUnitsTypeTableAdapter.Connection) Is Nothing)) Then
                    Return Me._sensorUnitsTypeTableAdapter.Connection
                End If
                If ((Not (Me._unitsTableAdapter) Is Nothing)  _
                            AndAlso (Not (Me._unitsTableAdapter.Connection) Is Nothing)) Then
                    Return Me._unitsTableAdapter.Connection
                End If
                Return Nothing
            End Get
            Set
                Me._connection = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property TableAdapterInstanceCount() As Integer
            Get
                Dim count As Integer = 0
                If (Not (Me.__2_0702TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0704TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0707TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0707_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0802TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0804TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0805TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0806TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0806_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0807TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0807_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0808TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__2_0808_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_022316TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030000TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030101TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030301TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030305TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030400TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030400_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030600TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_030600_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_040500TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_040500_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_040600TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_040600_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__23_230700TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__28_028303TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__28_028305TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__28_028309TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0702TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0704TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0707TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0802TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0804TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0805TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__3_0807TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0702TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0704TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0704_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0707TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0707_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0802TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0804TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0804_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0805TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0805_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0807TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__30_0807_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0702TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0704TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0707TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0802TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0804TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0805TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0805_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0807TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0807_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0808TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__31_0808_SensorsTableTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__4_070101TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__4_070102TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__5_050102TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_0_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_020204TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_1_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_2_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_5_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_6_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_7_010301TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_8_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__61_9_010201TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me.__8_0704TableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me._paste_ErrorsTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me._saveAndLoadTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me._saveAndLoadAvailabelTypesTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me._sensorTypeTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me._sensorUnitsTypeTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                If (Not (Me._unitsTableAdapter) Is Nothing) Then
                    count = (count + 1)
                End If
                Return count
            End Get
        End Property
        
    End Class
    
End Namespace
