Partial Public Class TablesDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class _23_040500_SensorsTableRow
        Inherits Global.System.Data.DataRow
        
        Private table23_040500_SensorsTable As _23_040500_SensorsTableDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_cmd() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.table_cmdColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_cmd' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.table_cmdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_version() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.table_versionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_version' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.table_versionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_size() As Integer
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.table_sizeColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_size' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.table_sizeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_name() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.table_nameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_name' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.table_nameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableSensorNames() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.TableSensorNamesColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableSensorNames' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.TableSensorNamesColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableSensorsType() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.TableSensorsTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableSensorsType' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.TableSensorsTypeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableSensorUnit() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.TableSensorUnitColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableSensorUnit' in table '23_040500_SensorsTable' is DBNull"& _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.TableSensorUnitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property UploadTable() As Boolean
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.UploadTableColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'UploadTable' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.UploadTableColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableOrder() As Integer
            Get
                Try 
                    Return CType(Me(Me.table23_040500_SensorsTable.TableOrderColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableOrder' in table '23_040500_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040500_SensorsTable.TableOrderColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_cmdNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.table_cmdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_cmdNull()
            Me(Me.table23_040500_SensorsTable.table_cmdColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_versionNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.table_versionColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_versionNull()
            Me(Me.table23_040500_SensorsTable.table_versionColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_sizeNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.table_sizeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_sizeNull()
            Me(Me.table23_040500_SensorsTable.table_sizeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_nameNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.table_nameColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_nameNull()
            Me(Me.table23_040500_SensorsTable.table_nameColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTableSensorNamesNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.TableSensorNamesColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTableSensorNamesNull()
            Me(Me.table23_040500_SensorsTable.TableSensorNamesColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTableSensorsTypeNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.TableSensorsTypeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTableSensorsTypeNull()
            Me(Me.table23_040500_SensorsTable.TableSensorsTypeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTableSensorUnitNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.TableSensorUnitColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTableSensorUnitNull()
            Me(Me.table23_040500_SensorsTable.TableSensorUnitColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsUploadTableNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.UploadTableColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetUploadTableNull()
            Me(Me.table23_040500_SensorsTable.UploadTableColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTableOrderNull() As Boolean
            Return Me.IsNull(Me.table23_040500_SensorsTable.TableOrderColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTableOrderNull()
            Me(Me.table23_040500_SensorsTable.TableOrderColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class _23_040600Row
        Inherits Global.System.Data.DataRow
        
        Private table23_040600 As _23_040600DataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.table23_040600 = CType(Me.Table,_23_040600DataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_cmd() As String
            Get
                Return CType(Me(Me.table23_040600.table_cmdColumn),String)
            End Get
            Set
                Me(Me.table23_040600.table_cmdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_version() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600.table_versionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_version' in table '23_040600' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600.table_versionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_size() As Integer
            Get
                Try 
                    Return CType(Me(Me.table23_040600.table_sizeColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_size' in table '23_040600' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600.table_sizeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_name() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600.table_nameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_name' in table '23_040600' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600.table_nameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_versionNull() As Boolean
            Return Me.IsNull(Me.table23_040600.table_versionColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_versionNull()
            Me(Me.table23_040600.table_versionColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_sizeNull() As Boolean
            Return Me.IsNull(Me.table23_040600.table_sizeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_sizeNull()
            Me(Me.table23_040600.table_sizeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_nameNull() As Boolean
            Return Me.IsNull(Me.table23_040600.table_nameColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_nameNull()
            Me(Me.table23_040600.table_nameColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class _23_040600_SensorsTableRow
        Inherits Global.System.Data.DataRow
        
        Private table23_040600_SensorsTable As _23_040600_SensorsTableDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.table23_040600_SensorsTable = CType(Me.Table,_23_040600_SensorsTableDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_cmd() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.table_cmdColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_cmd' in table '23_040600_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.table_cmdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_version() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.table_versionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_version' in table '23_040600_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.table_versionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_size() As Integer
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.table_sizeColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_size' in table '23_040600_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.table_sizeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property table_name() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.table_nameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'table_name' in table '23_040600_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.table_nameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableSensorNames() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.TableSensorNamesColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableSensorNames' in table '23_040600_SensorsTable' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.TableSensorNamesColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableSensorsType() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.TableSensorsTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableSensorsType' in table '23_040600_SensorsTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.TableSensorsTypeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableSensorUnit() As String
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.TableSensorUnitColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableSensorUnit' in table '23_040600_SensorsTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.TableSensorUnitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property UploadTable() As Boolean
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.UploadTableColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'UploadTable' in table '23_040600_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.UploadTableColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TableOrder() As Integer
            Get
                Try 
                    Return CType(Me(Me.table23_040600_SensorsTable.TableOrderColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableOrder' in table '23_040600_SensorsTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.table23_040600_SensorsTable.TableOrderColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_cmdNull() As Boolean
            Return Me.IsNull(Me.table23_040600_SensorsTable.table_cmdColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_cmdNull()
            Me(Me.table23_040600_SensorsTable.table_cmdColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_versionNull() As Boolean
            Return Me.IsNull(Me.table23_040600_SensorsTable.table_versionColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_versionNull()
            Me(Me.table23_040600_SensorsTable.table_versionColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_sizeNull() As Boolean
            Return Me.IsNull(Me.table23_040600_SensorsTable.table_sizeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_sizeNull()
            Me(Me.table23_040600_SensorsTable.table_sizeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function Istable_nameNull() As Boolean
            Return Me.IsNull(Me.table23_040600_SensorsTable.table_nameColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub Settable_nameNull()
            Me(Me.table23_040600_SensorsTable.table_nameColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTableSensorNamesNull() As Boolean
            Return Me.IsNull(Me.table23_040600_SensorsTable.TableSensorNamesColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTableSensorNamesNull()
            Me(Me.table23_040600_SensorsTable.TableSensorNamesColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTableSensorsTypeNull() As Boolean
            Return Me.IsNull(Me.table23_040600_SensorsTable.TableSensorsTypeColumn)
        End Function
        
    End Class
    
End Class
