Partial Public Class TablesDataSet
    Inherits Global.System.Data.DataSet
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Sub InitVars(ByVal initTable As Boolean)
        Me.table2_0702 = CType(MyBase.Tables("2_0702"),_2_0702DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0702) Is Nothing) Then
                Me.table2_0702.InitVars
            End If
        End If
        Me.table2_0704 = CType(MyBase.Tables("2_0704"),_2_0704DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0704) Is Nothing) Then
                Me.table2_0704.InitVars
            End If
        End If
        Me.table2_0707 = CType(MyBase.Tables("2_0707"),_2_0707DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0707) Is Nothing) Then
                Me.table2_0707.InitVars
            End If
        End If
        Me.table2_0707_SensorsTable = CType(MyBase.Tables("2_0707_SensorsTable"),_2_0707_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0707_SensorsTable) Is Nothing) Then
                Me.table2_0707_SensorsTable.InitVars
            End If
        End If
        Me.table2_0802 = CType(MyBase.Tables("2_0802"),_2_0802DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0802) Is Nothing) Then
                Me.table2_0802.InitVars
            End If
        End If
        Me.table2_0804 = CType(MyBase.Tables("2_0804"),_2_0804DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0804) Is Nothing) Then
                Me.table2_0804.InitVars
            End If
        End If
        Me.table2_0805 = CType(MyBase.Tables("2_0805"),_2_0805DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0805) Is Nothing) Then
                Me.table2_0805.InitVars
            End If
        End If
        Me.table2_0806 = CType(MyBase.Tables("2_0806"),_2_0806DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0806) Is Nothing) Then
                Me.table2_0806.InitVars
            End If
        End If
        Me.table2_0806_SensorsTable = CType(MyBase.Tables("2_0806_SensorsTable"),_2_0806_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0806_SensorsTable) Is Nothing) Then
                Me.table2_0806_SensorsTable.InitVars
            End If
        End If
        Me.table2_0807 = CType(MyBase.Tables("2_0807"),_2_0807DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0807) Is Nothing) Then
                Me.table2_0807.InitVars
            End If
        End If
        Me.table2_0807_SensorsTable = CType(MyBase.Tables("2_0807_SensorsTable"),_2_0807_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0807_SensorsTable) Is Nothing) Then
                Me.table2_0807_SensorsTable.InitVars
            End If
        End If
        Me.table2_0808 = CType(MyBase.Tables("2_0808"),_2_0808DataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0808) Is Nothing) Then
                Me.table2_0808.InitVars
            End If
        End If
        Me.table2_0808_SensorsTable = CType(MyBase.Tables("2_0808_SensorsTable"),_2_0808_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table2_0808_SensorsTable) Is Nothing) Then
                Me.table2_0808_SensorsTable.InitVars
            End If
        End If
        Me.table23_022316 = CType(MyBase.Tables("23_022316"),_23_022316DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_022316) Is Nothing) Then
                Me.table23_022316.InitVars
            End If
        End If
        Me.table23_030000 = CType(MyBase.Tables("23_030000"),_23_030000DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030000) Is Nothing) Then
                Me.table23_030000.InitVars
            End If
        End If
        Me.table23_030101 = CType(MyBase.Tables("23_030101"),_23_030101DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030101) Is Nothing) Then
                Me.table23_030101.InitVars
            End If
        End If
        Me.table23_030201 = CType(MyBase.Tables("23_030201"),_23_030201DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030201) Is Nothing) Then
                Me.table23_030201.InitVars
            End If
        End If
        Me.table23_030301 = CType(MyBase.Tables("23_030301"),_23_030301DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030301) Is Nothing) Then
                Me.table23_030301.InitVars
            End If
        End If
        Me.table23_030305 = CType(MyBase.Tables("23_030305"),_23_030305DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030305) Is Nothing) Then
                Me.table23_030305.InitVars
            End If
        End If
        Me.table23_030400 = CType(MyBase.Tables("23_030400"),_23_030400DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030400) Is Nothing) Then
                Me.table23_030400.InitVars
            End If
        End If
        Me.table23_030400_SensorsTable = CType(MyBase.Tables("23_030400_SensorsTable"),_23_030400_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030400_SensorsTable) Is Nothing) Then
                Me.table23_030400_SensorsTable.InitVars
            End If
        End If
        Me.table23_030600 = CType(MyBase.Tables("23_030600"),_23_030600DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030600) Is Nothing) Then
                Me.table23_030600.InitVars
            End If
        End If
        Me.table23_030600_SensorsTable = CType(MyBase.Tables("23_030600_SensorsTable"),_23_030600_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table23_030600_SensorsTable) Is Nothing) Then
                Me.table23_030600_SensorsTable.InitVars
            End If
        End If
        Me.table23_040500 = CType(MyBase.Tables("23_040500"),_23_040500DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_040500) Is Nothing) Then
                Me.table23_040500.InitVars
            End If
        End If
        Me.table23_040500_SensorsTable = CType(MyBase.Tables("23_040500_SensorsTable"),_23_040500_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table23_040500_SensorsTable) Is Nothing) Then
                Me.table23_040500_SensorsTable.InitVars
            End If
        End If
        Me.table23_040600 = CType(MyBase.Tables("23_040600"),_23_040600DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_040600) Is Nothing) Then
                Me.table23_040600.InitVars
            End If
        End If
        Me.table23_040600_SensorsTable = CType(MyBase.Tables("23_040600_SensorsTable"),_23_040600_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table23_040600_SensorsTable) Is Nothing) Then
                Me.table23_040600_SensorsTable.InitVars
            End If
        End If
        Me.table23_230700 = CType(MyBase.Tables("23_230700"),_23_230700DataTable)
        If (initTable = true) Then
            If (Not (Me.table23_230700) Is Nothing) Then
                Me.table23_230700.InitVars
            End If
        End If
        Me.table28_028303 = CType(MyBase.Tables("28_028303"),_28_028303DataTable)
        If (initTable = true) Then
            If (Not (Me.table28_028303) Is Nothing) Then
                Me.table28_028303.InitVars
            End If
        End If
        Me.table28_028305 = CType(MyBase.Tables("28_028305"),_28_028305DataTable)
        If (initTable = true) Then
            If (Not (Me.table28_028305) Is Nothing) Then
                Me.table28_028305.InitVars
            End If
        End If
        Me.table28_028309 = CType(MyBase.Tables("28_028309"),_28_028309DataTable)
        If (initTable = true) Then
            If (Not (Me.table28_028309) Is Nothing) Then
                Me.table28_028309.InitVars
            End If
        End If
        Me.table3_0702 = CType(MyBase.Tables("3_0702"),_3_0702DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0702) Is Nothing) Then
                Me.table3_0702.InitVars
            End If
        End If
        Me.table3_0704 = CType(MyBase.Tables("3_0704"),_3_0704DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0704) Is Nothing) Then
                Me.table3_0704.InitVars
            End If
        End If
        Me.table3_0707 = CType(MyBase.Tables("3_0707"),_3_0707DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0707) Is Nothing) Then
                Me.table3_0707.InitVars
            End If
        End If
        Me.table3_0802 = CType(MyBase.Tables("3_0802"),_3_0802DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0802) Is Nothing) Then
                Me.table3_0802.InitVars
            End If
        End If
        Me.table3_0804 = CType(MyBase.Tables("3_0804"),_3_0804DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0804) Is Nothing) Then
                Me.table3_0804.InitVars
            End If
        End If
        Me.table3_0805 = CType(MyBase.Tables("3_0805"),_3_0805DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0805) Is Nothing) Then
                Me.table3_0805.InitVars
            End If
        End If
        Me.table3_0807 = CType(MyBase.Tables("3_0807"),_3_0807DataTable)
        If (initTable = true) Then
            If (Not (Me.table3_0807) Is Nothing) Then
                Me.table3_0807.InitVars
            End If
        End If
        Me.table30_0702 = CType(MyBase.Tables("30_0702"),_30_0702DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0702) Is Nothing) Then
                Me.table30_0702.InitVars
            End If
        End If
        Me.table30_0704 = CType(MyBase.Tables("30_0704"),_30_0704DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0704) Is Nothing) Then
                Me.table30_0704.InitVars
            End If
        End If
        Me.table30_0704_SensorsTable = CType(MyBase.Tables("30_0704_SensorsTable"),_30_0704_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0704_SensorsTable) Is Nothing) Then
                Me.table30_0704_SensorsTable.InitVars
            End If
        End If
        Me.table30_0707 = CType(MyBase.Tables("30_0707"),_30_0707DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0707) Is Nothing) Then
                Me.table30_0707.InitVars
            End If
        End If
        Me.table30_0707_SensorsTable = CType(MyBase.Tables("30_0707_SensorsTable"),_30_0707_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0707_SensorsTable) Is Nothing) Then
                Me.table30_0707_SensorsTable.InitVars
            End If
        End If
        Me.table30_0802 = CType(MyBase.Tables("30_0802"),_30_0802DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0802) Is Nothing) Then
                Me.table30_0802.InitVars
            End If
        End If
        Me.table30_0804 = CType(MyBase.Tables("30_0804"),_30_0804DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0804) Is Nothing) Then
                Me.table30_0804.InitVars
            End If
        End If
        Me.table30_0804_SensorsTable = CType(MyBase.Tables("30_0804_SensorsTable"),_30_0804_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0804_SensorsTable) Is Nothing) Then
                Me.table30_0804_SensorsTable.InitVars
            End If
        End If
        Me.table30_0805 = CType(MyBase.Tables("30_0805"),_30_0805DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0805) Is Nothing) Then
                Me.table30_0805.InitVars
            End If
        End If
        Me.table30_0805_SensorsTable = CType(MyBase.Tables("30_0805_SensorsTable"),_30_0805_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0805_SensorsTable) Is Nothing) Then
                Me.table30_0805_SensorsTable.InitVars
            End If
        End If
        Me.table30_0807 = CType(MyBase.Tables("30_0807"),_30_0807DataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0807) Is Nothing) Then
                Me.table30_0807.InitVars
            End If
        End If
        Me.table30_0807_SensorsTable = CType(MyBase.Tables("30_0807_SensorsTable"),_30_0807_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table30_0807_SensorsTable) Is Nothing) Then
                Me.table30_0807_SensorsTable.InitVars
            End If
        End If
        Me.table31_0702 = CType(MyBase.Tables("31_0702"),_31_0702DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0702) Is Nothing) Then
                Me.table31_0702.InitVars
            End If
        End If
        Me.table31_0704 = CType(MyBase.Tables("31_0704"),_31_0704DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0704) Is Nothing) Then
                Me.table31_0704.InitVars
            End If
        End If
        Me.table31_0707 = CType(MyBase.Tables("31_0707"),_31_0707DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0707) Is Nothing) Then
                Me.table31_0707.InitVars
            End If
        End If
        Me.table31_0802 = CType(MyBase.Tables("31_0802"),_31_0802DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0802) Is Nothing) Then
                Me.table31_0802.InitVars
            End If
        End If
        Me.table31_0804 = CType(MyBase.Tables("31_0804"),_31_0804DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0804) Is Nothing) Then
                Me.table31_0804.InitVars
            End If
        End If
        Me.table31_0805 = CType(MyBase.Tables("31_0805"),_31_0805DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0805) Is Nothing) Then
                Me.table31_0805.InitVars
            End If
        End If
        Me.table31_0805_SensorsTable = CType(MyBase.Tables("31_0805_SensorsTable"),_31_0805_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0805_SensorsTable) Is Nothing) Then
                Me.table31_0805_SensorsTable.InitVars
            End If
        End If
        Me.table31_0807 = CType(MyBase.Tables("31_0807"),_31_0807DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0807) Is Nothing) Then
                Me.table31_0807.InitVars
            End If
        End If
        Me.table31_0807_SensorsTable = CType(MyBase.Tables("31_0807_SensorsTable"),_31_0807_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0807_SensorsTable) Is Nothing) Then
                Me.table31_0807_SensorsTable.InitVars
            End If
        End If
        Me.table31_0808 = CType(MyBase.Tables("31_0808"),_31_0808DataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0808) Is Nothing) Then
                Me.table31_0808.InitVars
            End If
        End If
        Me.table31_0808_SensorsTable = CType(MyBase.Tables("31_0808_SensorsTable"),_31_0808_SensorsTableDataTable)
        If (initTable = true) Then
            If (Not (Me.table31_0808_SensorsTable) Is Nothing) Then
                Me.table31_0808_SensorsTable.InitVars
            End If
        End If
        Me.table4_070101 = CType(MyBase.Tables("4_070101"),_4_070101DataTable)
        If (initTable = true) Then
            If (Not (Me.table4_070101) Is Nothing) Then
                Me.table4_070101.InitVars
            End If
        End If
        Me.table4_070102 = CType(MyBase.Tables("4_070102"),_4_070102DataTable)
        If (initTable = true) Then
            If (Not (Me.table4_070102) Is Nothing) Then
                Me.table4_070102.InitVars
            End If
        End If
        Me.table5_050102 = CType(MyBase.Tables("5_050102"),_5_050102DataTable)
        If (initTable = true) Then
            If (Not (Me.table5_050102) Is Nothing) Then
                Me.table5_050102.InitVars
            End If
        End If
        Me.table61_0_010201 = CType(MyBase.Tables("61_0_010201"),_61_0_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_0_010201) Is Nothing) Then
                Me.table61_0_010201.InitVars
            End If
        End If
        Me.table61_020204 = CType(MyBase.Tables("61_020204"),_61_020204DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_020204) Is Nothing) Then
                Me.table61_020204.InitVars
            End If
        End If
        Me.table61_1_010201 = CType(MyBase.Tables("61_1_010201"),_61_1_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_1_010201) Is Nothing) Then
                Me.table61_1_010201.InitVars
            End If
        End If
        Me.table61_2_010201 = CType(MyBase.Tables("61_2_010201"),_61_2_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_2_010201) Is Nothing) Then
                Me.table61_2_010201.InitVars
            End If
        End If
        Me.table61_5_010201 = CType(MyBase.Tables("61_5_010201"),_61_5_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_5_010201) Is Nothing) Then
                Me.table61_5_010201.InitVars
            End If
        End If
        Me.table61_6_010201 = CType(MyBase.Tables("61_6_010201"),_61_6_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_6_010201) Is Nothing) Then
                Me.table61_6_010201.InitVars
            End If
        End If
        Me.table61_7_010301 = CType(MyBase.Tables("61_7_010301"),_61_7_010301DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_7_010301) Is Nothing) Then
                Me.table61_7_010301.InitVars
            End If
        End If
        Me.table61_8_010201 = CType(MyBase.Tables("61_8_010201"),_61_8_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_8_010201) Is Nothing) Then
                Me.table61_8_010201.InitVars
            End If
        End If
        Me.table61_9_010201 = CType(MyBase.Tables("61_9_010201"),_61_9_010201DataTable)
        If (initTable = true) Then
            If (Not (Me.table61_9_010201) Is Nothing) Then
                Me.table61_9_010201.InitVars
            End If
        End If
        Me.table8_0704 = CType(MyBase.Tables("8_0704"),_8_0704DataTable)
        If (initTable = true) Then
            If (Not (Me.table8_0704) Is Nothing) Then
                Me.table8_0704.InitVars
            End If
        End If
        Me.tablePaste_Errors = CType(MyBase.Tables("Paste Errors"),Paste_ErrorsDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePaste_Errors) Is Nothing) Then
                Me.tablePaste_Errors.InitVars
            End If
        End If
        Me.tableSaveAndLoad = CType(MyBase.Tables("SaveAndLoad"),SaveAndLoadDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSaveAndLoad) Is Nothing) Then
                Me.tableSaveAndLoad.InitVars
            End If
        End If
        Me.tableSaveAndLoadAvailabelTypes = CType(MyBase.Tables("SaveAndLoadAvailabelTypes"),SaveAndLoadAvailabelTypesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSaveAndLoadAvailabelTypes) Is Nothing) Then
                Me.tableSaveAndLoadAvailabelTypes.InitVars
            End If
        End If
        Me.tableSensorType = CType(MyBase.Tables("SensorType"),SensorTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSensorType) Is Nothing) Then
                Me.tableSensorType.InitVars
            End If
        End If
        Me.tableSensorUnitsType = CType(MyBase.Tables("SensorUnitsType"),SensorUnitsTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSensorUnitsType) Is Nothing) Then
                Me.tableSensorUnitsType.InitVars
            End If
        End If
        Me.tableUnits = CType(MyBase.Tables("Units"),UnitsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableUnits) Is Nothing) Then
                Me.tableUnits.InitVars
            End If
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "TablesDataSet"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/TablesDataSet.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.table2_0702 = New _2_0702DataTable()
        MyBase.Tables.Add(Me.table2_0702)
        Me.table2_0704 = New _2_0704DataTable()
        MyBase.Tables.Add(Me.table2_0704)
        Me.table2_0707 = New _2_0707DataTable()
        MyBase.Tables.Add(Me.table2_0707)
        Me.table2_0707_SensorsTable = New _2_0707_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table2_0707_SensorsTable)
        Me.table2_0802 = New _2_0802DataTable()
        MyBase.Tables.Add(Me.table2_0802)
        Me.table2_0804 = New _2_0804DataTable()
        MyBase.Tables.Add(Me.table2_0804)
        Me.table2_0805 = New _2_0805DataTable()
        MyBase.Tables.Add(Me.table2_0805)
        Me.table2_0806 = New _2_0806DataTable()
        MyBase.Tables.Add(Me.table2_0806)
        Me.table2_0806_SensorsTable = New _2_0806_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table2_0806_SensorsTable)
        Me.table2_0807 = New _2_0807DataTable()
        MyBase.Tables.Add(Me.table2_0807)
        Me.table2_0807_SensorsTable = New _2_0807_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table2_0807_SensorsTable)
        Me.table2_0808 = New _2_0808DataTable()
        MyBase.Tables.Add(Me.table2_0808)
        Me.table2_0808_SensorsTable = New _2_0808_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table2_0808_SensorsTable)
        Me.table23_022316 = New _23_022316DataTable()
        MyBase.Tables.Add(Me.table23_022316)
        Me.table23_030000 = New _23_030000DataTable()
        MyBase.Tables.Add(Me.table23_030000)
        Me.table23_030101 = New _23_030101DataTable()
        MyBase.Tables.Add(Me.table23_030101)
        Me.table23_030201 = New _23_030201DataTable()
        MyBase.Tables.Add(Me.table23_030201)
        Me.table23_030301 = New _23_030301DataTable()
        MyBase.Tables.Add(Me.table23_030301)
        Me.table23_030305 = New _23_030305DataTable()
        MyBase.Tables.Add(Me.table23_030305)
        Me.table23_030400 = New _23_030400DataTable()
        MyBase.Tables.Add(Me.table23_030400)
        Me.table23_030400_SensorsTable = New _23_030400_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table23_030400_SensorsTable)
        Me.table23_030600 = New _23_030600DataTable()
        MyBase.Tables.Add(Me.table23_030600)
        Me.table23_030600_SensorsTable = New _23_030600_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table23_030600_SensorsTable)
        Me.table23_040500 = New _23_040500DataTable()
        MyBase.Tables.Add(Me.table23_040500)
        Me.table23_040500_SensorsTable = New _23_040500_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table23_040500_SensorsTable)
        Me.table23_040600 = New _23_040600DataTable()
        MyBase.Tables.Add(Me.table23_040600)
        Me.table23_040600_SensorsTable = New _23_040600_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table23_040600_SensorsTable)
        Me.table23_230700 = New _23_230700DataTable()
        MyBase.Tables.Add(Me.table23_230700)
        Me.table28_028303 = New _28_028303DataTable()
        MyBase.Tables.Add(Me.table28_028303)
        Me.table28_028305 = New _28_028305DataTable()
        MyBase.Tables.Add(Me.table28_028305)
        Me.table28_028309 = New _28_028309DataTable()
        MyBase.Tables.Add(Me.table28_028309)
        Me.table3_0702 = New _3_0702DataTable()
        MyBase.Tables.Add(Me.table3_0702)
        Me.table3_0704 = New _3_0704DataTable()
        MyBase.Tables.Add(Me.table3_0704)
        Me.table3_0707 = New _3_0707DataTable()
        MyBase.Tables.Add(Me.table3_0707)
        Me.table3_0802 = New _3_0802DataTable()
        MyBase.Tables.Add(Me.table3_0802)
        Me.table3_0804 = New _3_0804DataTable()
        MyBase.Tables.Add(Me.table3_0804)
        Me.table3_0805 = New _3_0805DataTable()
        MyBase.Tables.Add(Me.table3_0805)
        Me.table3_0807 = New _3_0807DataTable()
        MyBase.Tables.Add(Me.table3_0807)
        Me.table30_0702 = New _30_0702DataTable()
        MyBase.Tables.Add(Me.table30_0702)
        Me.table30_0704 = New _30_0704DataTable()
        MyBase.Tables.Add(Me.table30_0704)
        Me.table30_0704_SensorsTable = New _30_0704_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table30_0704_SensorsTable)
        Me.table30_0707 = New _30_0707DataTable()
        MyBase.Tables.Add(Me.table30_0707)
        Me.table30_0707_SensorsTable = New _30_0707_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table30_0707_SensorsTable)
        Me.table30_0802 = New _30_0802DataTable()
        MyBase.Tables.Add(Me.table30_0802)
        Me.table30_0804 = New _30_0804DataTable()
        MyBase.Tables.Add(Me.table30_0804)
        Me.table30_0804_SensorsTable = New _30_0804_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table30_0804_SensorsTable)
        Me.table30_0805 = New _30_0805DataTable()
        MyBase.Tables.Add(Me.table30_0805)
        Me.table30_0805_SensorsTable = New _30_0805_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table30_0805_SensorsTable)
        Me.table30_0807 = New _30_0807DataTable()
        MyBase.Tables.Add(Me.table30_0807)
        Me.table30_0807_SensorsTable = New _30_0807_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table30_0807_SensorsTable)
        Me.table31_0702 = New _31_0702DataTable()
        MyBase.Tables.Add(Me.table31_0702)
        Me.table31_0704 = New _31_0704DataTable()
        MyBase.Tables.Add(Me.table31_0704)
        Me.table31_0707 = New _31_0707DataTable()
        MyBase.Tables.Add(Me.table31_0707)
        Me.table31_0802 = New _31_0802DataTable()
        MyBase.Tables.Add(Me.table31_0802)
        Me.table31_0804 = New _31_0804DataTable()
        MyBase.Tables.Add(Me.table31_0804)
        Me.table31_0805 = New _31_0805DataTable()
        MyBase.Tables.Add(Me.table31_0805)
        Me.table31_0805_SensorsTable = New _31_0805_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table31_0805_SensorsTable)
        Me.table31_0807 = New _31_0807DataTable()
        MyBase.Tables.Add(Me.table31_0807)
        Me.table31_0807_SensorsTable = New _31_0807_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table31_0807_SensorsTable)
        Me.table31_0808 = New _31_0808DataTable()
        MyBase.Tables.Add(Me.table31_0808)
        Me.table31_0808_SensorsTable = New _31_0808_SensorsTableDataTable()
        MyBase.Tables.Add(Me.table31_0808_SensorsTable)
        Me.table4_070101 = New _4_070101DataTable()
        MyBase.Tables.Add(Me.table4_070101)
        Me.table4_070102 = New _4_070102DataTable()
        MyBase.Tables.Add(Me.table4_070102)
        Me.table5_050102 = New _5_050102DataTable()
        MyBase.Tables.Add(Me.table5_050102)
        Me.table61_0_010201 = New _61_0_010201DataTable()
        MyBase.Tables.Add(Me.table61_0_010201)
        Me.table61_020204 = New _61_020204DataTable()
        MyBase.Tables.Add(Me.table61_020204)
        Me.table61_1_010201 = New _61_1_010201DataTable()
        MyBase.Tables.Add(Me.table61_1_010201)
        Me.table61_2_010201 = New _61_2_010201DataTable()
        MyBase.Tables.Add(Me.table61_2_010201)
        Me.table61_5_010201 = New _61_5_010201DataTable()
        MyBase.Tables.Add(Me.table61_5_010201)
        Me.table61_6_010201 = New _61_6_010201DataTable()
        MyBase.Tables.Add(Me.table61_6_010201)
        Me.table61_7_010301 = New _61_7_010301DataTable()
        MyBase.Tables.Add(Me.table61_7_010301)
        Me.table61_8_010201 = New _61_8_010201DataTable()
        MyBase.Tables.Add(Me.table61_8_010201)
        Me.table61_9_010201 = New _61_9_010201DataTable()
        MyBase.Tables.Add(Me.table61_9_010201)
        Me.table8_0704 = New _8_0704DataTable()
        MyBase.Tables.Add(Me.table8_0704)
        Me.tablePaste_Errors = New Paste_ErrorsDataTable()
        MyBase.Tables.Add(Me.tablePaste_Errors)
        Me.tableSaveAndLoad = New SaveAndLoadDataTable()
        MyBase.Tables.Add(Me.tableSaveAndLoad)
        Me.tableSaveAndLoadAvailabelTypes = New SaveAndLoadAvailabelTypesDataTable()
        MyBase.Tables.Add(Me.tableSaveAndLoadAvailabelTypes)
        Me.tableSensorType = New SensorTypeDataTable()
        MyBase.Tables.Add(Me.tableSensorType)
        Me.tableSensorUnitsType = New SensorUnitsTypeDataTable()
        MyBase.Tables.Add(Me.tableSensorUnitsType)
        Me.tableUnits = New UnitsDataTable()
        MyBase.Tables.Add(Me.tableUnits)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0702() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0704() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0707() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0707_SensorsTable() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0802() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0804() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0805() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0806() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0806_SensorsTable() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0807() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0807_SensorsTable() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0808() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_2_0808_SensorsTable() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_23_022316() As Boolean
        Return false
    End Function
    
End Class
