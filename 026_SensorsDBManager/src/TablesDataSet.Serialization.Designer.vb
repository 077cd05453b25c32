Partial Public Class TablesDataSet
    Inherits Global.System.Data.DataSet
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    '''<summary>
    '''Gets the collection of tables contained in the DataSet.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    '''<summary>
    '''Gets the collection of relations contained in the DataSet.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As TablesDataSet = CType(MyBase.Clone,TablesDataSet)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("2_0702")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0702DataTable(ds.Tables("2_0702")))
            End If
            If (Not (ds.Tables("2_0704")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0704DataTable(ds.Tables("2_0704")))
            End If
            If (Not (ds.Tables("2_0707")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0707DataTable(ds.Tables("2_0707")))
            End If
            If (Not (ds.Tables("2_0707_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0707_SensorsTableDataTable(ds.Tables("2_0707_SensorsTable")))
            End If
            If (Not (ds.Tables("2_0802")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0802DataTable(ds.Tables("2_0802")))
            End If
            If (Not (ds.Tables("2_0804")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0804DataTable(ds.Tables("2_0804")))
            End If
            If (Not (ds.Tables("2_0805")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0805DataTable(ds.Tables("2_0805")))
            End If
            If (Not (ds.Tables("2_0806")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0806DataTable(ds.Tables("2_0806")))
            End If
            If (Not (ds.Tables("2_0806_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0806_SensorsTableDataTable(ds.Tables("2_0806_SensorsTable")))
            End If
            If (Not (ds.Tables("2_0807")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0807DataTable(ds.Tables("2_0807")))
            End If
            If (Not (ds.Tables("2_0807_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0807_SensorsTableDataTable(ds.Tables("2_0807_SensorsTable")))
            End If
            If (Not (ds.Tables("2_0808")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0808DataTable(ds.Tables("2_0808")))
            End If
            If (Not (ds.Tables("2_0808_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _2_0808_SensorsTableDataTable(ds.Tables("2_0808_SensorsTable")))
            End If
            If (Not (ds.Tables("23_022316")) Is Nothing) Then
                MyBase.Tables.Add(New _23_022316DataTable(ds.Tables("23_022316")))
            End If
            If (Not (ds.Tables("23_030000")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030000DataTable(ds.Tables("23_030000")))
            End If
            If (Not (ds.Tables("23_030101")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030101DataTable(ds.Tables("23_030101")))
            End If
            If (Not (ds.Tables("23_030201")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030201DataTable(ds.Tables("23_030201")))
            End If
            If (Not (ds.Tables("23_030301")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030301DataTable(ds.Tables("23_030301")))
            End If
            If (Not (ds.Tables("23_030305")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030305DataTable(ds.Tables("23_030305")))
            End If
            If (Not (ds.Tables("23_030400")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030400DataTable(ds.Tables("23_030400")))
            End If
            If (Not (ds.Tables("23_030400_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030400_SensorsTableDataTable(ds.Tables("23_030400_SensorsTable")))
            End If
            If (Not (ds.Tables("23_030600")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030600DataTable(ds.Tables("23_030600")))
            End If
            If (Not (ds.Tables("23_030600_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _23_030600_SensorsTableDataTable(ds.Tables("23_030600_SensorsTable")))
            End If
            If (Not (ds.Tables("23_040500")) Is Nothing) Then
                MyBase.Tables.Add(New _23_040500DataTable(ds.Tables("23_040500")))
            End If
            If (Not (ds.Tables("23_040500_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _23_040500_SensorsTableDataTable(ds.Tables("23_040500_SensorsTable")))
            End If
            If (Not (ds.Tables("23_040600")) Is Nothing) Then
                MyBase.Tables.Add(New _23_040600DataTable(ds.Tables("23_040600")))
            End If
            If (Not (ds.Tables("23_040600_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _23_040600_SensorsTableDataTable(ds.Tables("23_040600_SensorsTable")))
            End If
            If (Not (ds.Tables("23_230700")) Is Nothing) Then
                MyBase.Tables.Add(New _23_230700DataTable(ds.Tables("23_230700")))
            End If
            If (Not (ds.Tables("28_028303")) Is Nothing) Then
                MyBase.Tables.Add(New _28_028303DataTable(ds.Tables("28_028303")))
            End If
            If (Not (ds.Tables("28_028305")) Is Nothing) Then
                MyBase.Tables.Add(New _28_028305DataTable(ds.Tables("28_028305")))
            End If
            If (Not (ds.Tables("28_028309")) Is Nothing) Then
                MyBase.Tables.Add(New _28_028309DataTable(ds.Tables("28_028309")))
            End If
            If (Not (ds.Tables("3_0702")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0702DataTable(ds.Tables("3_0702")))
            End If
            If (Not (ds.Tables("3_0704")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0704DataTable(ds.Tables("3_0704")))
            End If
            If (Not (ds.Tables("3_0707")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0707DataTable(ds.Tables("3_0707")))
            End If
            If (Not (ds.Tables("3_0802")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0802DataTable(ds.Tables("3_0802")))
            End If
            If (Not (ds.Tables("3_0804")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0804DataTable(ds.Tables("3_0804")))
            End If
            If (Not (ds.Tables("3_0805")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0805DataTable(ds.Tables("3_0805")))
            End If
            If (Not (ds.Tables("3_0807")) Is Nothing) Then
                MyBase.Tables.Add(New _3_0807DataTable(ds.Tables("3_0807")))
            End If
            If (Not (ds.Tables("30_0702")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0702DataTable(ds.Tables("30_0702")))
            End If
            If (Not (ds.Tables("30_0704")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0704DataTable(ds.Tables("30_0704")))
            End If
            If (Not (ds.Tables("30_0704_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0704_SensorsTableDataTable(ds.Tables("30_0704_SensorsTable")))
            End If
            If (Not (ds.Tables("30_0707")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0707DataTable(ds.Tables("30_0707")))
            End If
            If (Not (ds.Tables("30_0707_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0707_SensorsTableDataTable(ds.Tables("30_0707_SensorsTable")))
            End If
            If (Not (ds.Tables("30_0802")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0802DataTable(ds.Tables("30_0802")))
            End If
            If (Not (ds.Tables("30_0804")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0804DataTable(ds.Tables("30_0804")))
            End If
            If (Not (ds.Tables("30_0804_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0804_SensorsTableDataTable(ds.Tables("30_0804_SensorsTable")))
            End If
            If (Not (ds.Tables("30_0805")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0805DataTable(ds.Tables("30_0805")))
            End If
            If (Not (ds.Tables("30_0805_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0805_SensorsTableDataTable(ds.Tables("30_0805_SensorsTable")))
            End If
            If (Not (ds.Tables("30_0807")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0807DataTable(ds.Tables("30_0807")))
            End If
            If (Not (ds.Tables("30_0807_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _30_0807_SensorsTableDataTable(ds.Tables("30_0807_SensorsTable")))
            End If
            If (Not (ds.Tables("31_0702")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0702DataTable(ds.Tables("31_0702")))
            End If
            If (Not (ds.Tables("31_0704")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0704DataTable(ds.Tables("31_0704")))
            End If
            If (Not (ds.Tables("31_0707")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0707DataTable(ds.Tables("31_0707")))
            End If
            If (Not (ds.Tables("31_0802")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0802DataTable(ds.Tables("31_0802")))
            End If
            If (Not (ds.Tables("31_0804")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0804DataTable(ds.Tables("31_0804")))
            End If
            If (Not (ds.Tables("31_0805")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0805DataTable(ds.Tables("31_0805")))
            End If
            If (Not (ds.Tables("31_0805_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0805_SensorsTableDataTable(ds.Tables("31_0805_SensorsTable")))
            End If
            If (Not (ds.Tables("31_0807")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0807DataTable(ds.Tables("31_0807")))
            End If
            If (Not (ds.Tables("31_0807_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0807_SensorsTableDataTable(ds.Tables("31_0807_SensorsTable")))
            End If
            If (Not (ds.Tables("31_0808")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0808DataTable(ds.Tables("31_0808")))
            End If
            If (Not (ds.Tables("31_0808_SensorsTable")) Is Nothing) Then
                MyBase.Tables.Add(New _31_0808_SensorsTableDataTable(ds.Tables("31_0808_SensorsTable")))
            End If
            If (Not (ds.Tables("4_070101")) Is Nothing) Then
                MyBase.Tables.Add(New _4_070101DataTable(ds.Tables("4_070101")))
            End If
            If (Not (ds.Tables("4_070102")) Is Nothing) Then
                MyBase.Tables.Add(New _4_070102DataTable(ds.Tables("4_070102")))
            End If
            If (Not (ds.Tables("5_050102")) Is Nothing) Then
                MyBase.Tables.Add(New _5_050102DataTable(ds.Tables("5_050102")))
            End If
            If (Not (ds.Tables("61_0_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_0_010201DataTable(ds.Tables("61_0_010201")))
            End If
            If (Not (ds.Tables("61_020204")) Is Nothing) Then
                MyBase.Tables.Add(New _61_020204DataTable(ds.Tables("61_020204")))
            End If
            If (Not (ds.Tables("61_1_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_1_010201DataTable(ds.Tables("61_1_010201")))
            End If
            If (Not (ds.Tables("61_2_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_2_010201DataTable(ds.Tables("61_2_010201")))
            End If
            If (Not (ds.Tables("61_5_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_5_010201DataTable(ds.Tables("61_5_010201")))
            End If
            If (Not (ds.Tables("61_6_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_6_010201DataTable(ds.Tables("61_6_010201")))
            End If
            If (Not (ds.Tables("61_7_010301")) Is Nothing) Then
                MyBase.Tables.Add(New _61_7_010301DataTable(ds.Tables("61_7_010301")))
            End If
            If (Not (ds.Tables("61_8_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_8_010201DataTable(ds.Tables("61_8_010201")))
            End If
            If (Not (ds.Tables("61_9_010201")) Is Nothing) Then
                MyBase.Tables.Add(New _61_9_010201DataTable(ds.Tables("61_9_010201")))
            End If
            If (Not (ds.Tables("8_0704")) Is Nothing) Then
                MyBase.Tables.Add(New _8_0704DataTable(ds.Tables("8_0704")))
            End If
            If (Not (ds.Tables("Paste Errors")) Is Nothing) Then
                MyBase.Tables.Add(New Paste_ErrorsDataTable(ds.Tables("Paste Errors")))
            End If
            If (Not (ds.Tables("SaveAndLoad")) Is Nothing) Then
                MyBase.Tables.Add(New SaveAndLoadDataTable(ds.Tables("SaveAndLoad")))
            End If
            If (Not (ds.Tables("SaveAndLoadAvailabelTypes")) Is Nothing) Then
                MyBase.Tables.Add(New SaveAndLoadAvailabelTypesDataTable(ds.Tables("SaveAndLoadAvailabelTypes")))
            End If
            If (Not (ds.Tables("SensorType")) Is Nothing) Then
                MyBase.Tables.Add(New SensorTypeDataTable(ds.Tables("SensorType")))
            End If
            If (Not (ds.Tables("SensorUnitsType")) Is Nothing) Then
                MyBase.Tables.Add(New SensorUnitsTypeDataTable(ds.Tables("SensorUnitsType")))
            End If
            If (Not (ds.Tables("Units")) Is Nothing) Then
                MyBase.Tables.Add(New UnitsDataTable(ds.Tables("Units")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
End Class
