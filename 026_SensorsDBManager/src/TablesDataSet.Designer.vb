Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("TablesDataSet"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class TablesDataSet
    Inherits Global.System.Data.DataSet
    
    Private table2_0702 As _2_0702DataTable
    
    Private table2_0704 As _2_0704DataTable
    
    Private table2_0707 As _2_0707DataTable
    
    Private table2_0707_SensorsTable As _2_0707_SensorsTableDataTable
    
    Private table2_0802 As _2_0802DataTable
    
    Private table2_0804 As _2_0804DataTable
    
    Private table2_0805 As _2_0805DataTable
    
    Private table2_0806 As _2_0806DataTable
    
    Private table2_0806_SensorsTable As _2_0806_SensorsTableDataTable
    
    Private table2_0807 As _2_0807DataTable
    
    Private table2_0807_SensorsTable As _2_0807_SensorsTableDataTable
    
    Private table2_0808 As _2_0808DataTable
    
    Private table2_0808_SensorsTable As _2_0808_SensorsTableDataTable
    
    Private table23_022316 As _23_022316DataTable
    
    Private table23_030000 As _23_030000DataTable
    
    Private table23_030101 As _23_030101DataTable
    
    Private table23_030201 As _23_030201DataTable
    
    Private table23_030301 As _23_030301DataTable
    
    Private table23_030305 As _23_030305DataTable
    
    Private table23_030400 As _23_030400DataTable
    
    Private table23_030400_SensorsTable As _23_030400_SensorsTableDataTable
    
    Private table23_030600 As _23_030600DataTable
    
    Private table23_030600_SensorsTable As _23_030600_SensorsTableDataTable
    
    Private table23_040500 As _23_040500DataTable
    
    Private table23_040500_SensorsTable As _23_040500_SensorsTableDataTable
    
    Private table23_040600 As _23_040600DataTable
    
    Private table23_040600_SensorsTable As _23_040600_SensorsTableDataTable
    
    Private table23_230700 As _23_230700DataTable
    
    Private table28_028303 As _28_028303DataTable
    
    Private table28_028305 As _28_028305DataTable
    
    Private table28_028309 As _28_028309DataTable
    
    Private table3_0702 As _3_0702DataTable
    
    Private table3_0704 As _3_0704DataTable
    
    Private table3_0707 As _3_0707DataTable
    
    Private table3_0802 As _3_0802DataTable
    
    Private table3_0804 As _3_0804DataTable
    
    Private table3_0805 As _3_0805DataTable
    
    Private table3_0807 As _3_0807DataTable
    
    Private table30_0702 As _30_0702DataTable
    
    Private table30_0704 As _30_0704DataTable
    
    Private table30_0704_SensorsTable As _30_0704_SensorsTableDataTable
    
    Private table30_0707 As _30_0707DataTable
    
    Private table30_0707_SensorsTable As _30_0707_SensorsTableDataTable
    
    Private table30_0802 As _30_0802DataTable
    
    Private table30_0804 As _30_0804DataTable
    
    Private table30_0804_SensorsTable As _30_0804_SensorsTableDataTable
    
    Private table30_0805 As _30_0805DataTable
    
    Private table30_0805_SensorsTable As _30_0805_SensorsTableDataTable
    
    Private table30_0807 As _30_0807DataTable
    
    Private table30_0807_SensorsTable As _30_0807_SensorsTableDataTable
    
    Private table31_0702 As _31_0702DataTable
    
    Private table31_0704 As _31_0704DataTable
    
    Private table31_0707 As _31_0707DataTable
    
    Private table31_0802 As _31_0802DataTable
    
    Private table31_0804 As _31_0804DataTable
    
    Private table31_0805 As _31_0805DataTable
    
    Private table31_0805_SensorsTable As _31_0805_SensorsTableDataTable
    
    Private table31_0807 As _31_0807DataTable
    
    Private table31_0807_SensorsTable As _31_0807_SensorsTableDataTable
    
    Private table31_0808 As _31_0808DataTable
    
    Private table31_0808_SensorsTable As _31_0808_SensorsTableDataTable
    
    Private table4_070101 As _4_070101DataTable
    
    Private table4_070102 As _4_070102DataTable
    
    Private table5_050102 As _5_050102DataTable
    
    Private table61_0_010201 As _61_0_010201DataTable
    
    Private table61_020204 As _61_020204DataTable
    
    Private table61_1_010201 As _61_1_010201DataTable
    
    Private table61_2_010201 As _61_2_010201DataTable
    
    Private table61_5_010201 As _61_5_010201DataTable
    
    Private table61_6_010201 As _61_6_010201DataTable
    
    Private table61_7_010301 As _61_7_010301DataTable
    
    Private table61_8_010201 As _61_8_010201DataTable
    
    Private table61_9_010201 As _61_9_010201DataTable
    
    Private table8_0704 As _8_0704DataTable
    
    Private tablePaste_Errors As Paste_ErrorsDataTable
    
    Private tableSaveAndLoad As SaveAndLoadDataTable
    
    Private tableSaveAndLoadAvailabelTypes As SaveAndLoadAvailabelTypesDataTable
    
    Private tableSensorType As SensorTypeDataTable
    
    Private tableSensorUnitsType As SensorUnitsTypeDataTable
    
    Private tableUnits As UnitsDataTable
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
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
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0702() As _2_0702DataTable
        Get
            Return Me.table2_0702
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0704() As _2_0704DataTable
        Get
            Return Me.table2_0704
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0707() As _2_0707DataTable
        Get
            Return Me.table2_0707
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0707_SensorsTable() As _2_0707_SensorsTableDataTable
        Get
            Return Me.table2_0707_SensorsTable
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0802() As _2_0802DataTable
        Get
            Return Me.table2_0802
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0804() As _2_0804DataTable
        Get
            Return Me.table2_0804
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0805() As _2_0805DataTable
        Get
            Return Me.table2_0805
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0806() As _2_0806DataTable
        Get
            Return Me.table2_0806
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0806_SensorsTable() As _2_0806_SensorsTableDataTable
        Get
            Return Me.table2_0806_SensorsTable
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0807() As _2_0807DataTable
        Get
            Return Me.table2_0807
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0807_SensorsTable() As _2_0807_SensorsTableDataTable
        Get
            Return Me.table2_0807_SensorsTable
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0808() As _2_0808DataTable
        Get
            Return Me.table2_0808
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _2_0808_SensorsTable() As _2_0808_SensorsTableDataTable
        Get
            Return Me.table2_0808_SensorsTable
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _23_022316() As _23_022316DataTable
        Get
            Return Me.table23_022316
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _23_030000() As _23_030000DataTable
        Get
            Return Me.table23_030000
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _23_030101() As _23_030101DataTable
        Get
            Return Me.table23_030101
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property _23_030201() As _23_030201DataTable
        Get
            Return Me.table23_030201
        End Get
    End Property
    
End Class
