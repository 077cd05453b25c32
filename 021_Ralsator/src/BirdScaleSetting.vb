' Acts as the front for the bird scale settings table, whose layout depends on the scale mode.
' ReadData reads and unpacks this table's own data. It then passes the name for the current mode
' (sexed or mixed) to RemoveUnUsedRelatedTables and stores the matching related table as the
' active mode object. From then on, sizes, display, copying, transmission, validation and chart
' loading are all forwarded to that object, so ReadData must succeed before any of them is called.
#Region "Option Statements"

Option Explicit On
Option Strict Off

#End Region

#Region "Imports Statements"

Imports DalnoMex

#End Region

Public Class BirdScaleSetting
    Inherits GlobalSetting

#Region "Variables Deceleration"

    ''' <summary>
    ''' Declared without a type, so under Option Strict Off every call on it is late-bound and
    ''' resolved at run time; it stays Nothing until ReadData finds a mode table.
    ''' </summary>
    Private _ActiveScaleSettingMode



#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
        ' Command ID 132 identifies this wrapper table; the flags set below apply to the wrapper,
        ' while the active mode object has its own settings.
        m_intTableCommandID = 132
        _ShowColumnsHeader = False
        enable_send_to = False
        m_boolShowDownGrid = False
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' These sizes come from the active object, so they follow the mode chosen by the most recent
    ''' ReadData.
    ''' </summary>
    Public Overrides ReadOnly Property TableTotalRows As Integer
        Get
            Return _ActiveScaleSettingMode.TableTotalRows
        End Get
    End Property
    Public Overrides ReadOnly Property TableTotalColumns As Integer
        Get
            Return _ActiveScaleSettingMode.TableTotalColumns
        End Get
    End Property
    Public Overrides ReadOnly Property ColumnsToDisplay As Integer
        Get
            Return _ActiveScaleSettingMode.ColumnsToDisplay
        End Get
    End Property
    Public Overrides ReadOnly Property ShowColumnsHeader As Boolean
        Get
            Return _ActiveScaleSettingMode.ShowColumnsHeader
        End Get
    End Property


#End Region

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean

        Dim ReadOK As Boolean
        ReadOK = MyBase.ReadData(Primary, offset)
        If ReadOK Then
            ' Unpacks through the base class rather than the override, because the override
            ' forwards to an active object that is not chosen yet on the first read.
            MyBase.CopyData(DataDirection.FromIncomingBuffer)

            If Me.ScaleMode = ScaleMode.Sexed Then
                RemoveUnUsedRelatedTables(New String() {"BirdScaleSetting_SEXED"})
            Else
                RemoveUnUsedRelatedTables(New String() {"BirdScaleSetting_MIXED"})
            End If
            'Get the active objects
            For OBJ As Integer = 0 To _RelatedObjects.Count - 1 Step 1
                ' Matches by run-time type name; if both names are still in the list the later one
                ' wins, and if neither is, the previous active object is kept.
                Select Case _RelatedObjects(OBJ).GetType().Name
                    Case "BirdScaleSetting_SEXED"
                        _ActiveScaleSettingMode = _RelatedObjects(OBJ)
                    Case "BirdScaleSetting_MIXED"
                        _ActiveScaleSettingMode = _RelatedObjects(OBJ)
                End Select
            Next
            ' The chosen table receives the same init set and related list, which lets it pick out
            ' its own helper tables such as ReferenceWeight and ScaleTimes.
            _ActiveScaleSettingMode.InitializeTable(m_objTableInitSet, _RelatedObjects)

            ReadData = True
        Else
            ReadData = False
        End If
    End Function

    ''' <summary>
    ''' Transmission is left entirely to the active mode object; the wrapper sends nothing of its
    ''' own here.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
        Return _ActiveScaleSettingMode.TransmitData(Primery, offset)
    End Function

    ''' <summary>
    ''' The grid shape comes from the active object's totals, set by its SetRowsAndColsNum; for
    ''' example, sexed version 5 gives 2 columns and 6 rows.
    ''' </summary>
    Public Overrides Sub AddRowsAndColumnsToDatatable(ByRef dg_table As datagridTable)

        dg_table.AddColumns(_ActiveScaleSettingMode.TableTotalColumns)
        dg_table.AddRows(_ActiveScaleSettingMode.TableTotalRows)

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        _ActiveScaleSettingMode.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return _ActiveScaleSettingMode.PrepareGridForDisplay(dg_display)

    End Function


    Public Overrides Sub SetRowsAndColsNum()
        _ActiveScaleSettingMode.SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        _ActiveScaleSettingMode.ConvertDataFromStructureToDataTable(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' AbortTransmit is not passed on, so the active object uses its default of False and the
        ' caller's flag is left unchanged.
        _ActiveScaleSettingMode.UpdateStruct(dg_table, dg_display)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        _ActiveScaleSettingMode.ValueValidation(row_num, col_num, dg_table)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Return _ActiveScaleSettingMode.LoadChart(dg_table, file_path, form_title)

    End Function

End Class
