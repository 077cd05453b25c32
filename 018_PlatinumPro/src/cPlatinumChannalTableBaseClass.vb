' Provides the abstract base for channel tables that show a lower grid of one cell next to the
' main grid. The constructor turns the lower grid on and backs it with a DataTable, and
' DownGridProperties describes it as one column and one row, centred. Each derived class supplies
' the card kind, the IO types and the per-card device data, and reacts to edits by overriding
' UpdateRelayStatus, which does nothing here.
Imports DalnoMex

Public MustInherit Class cPlatinumChannalTableBaseClass
    Inherits cPlatinumProIOBaseTable

    Protected Property ForDisplay As Boolean = False
    Protected m_objHelper As clsDeviceTablesUIHelper
    Protected m_intCardNumber As Short

    'abstract properties:
    Protected MustOverride Property CardKind As CARD_KIND
    Protected MustOverride Property IOType As DeviceIOType
    Protected MustOverride Property TypeOfIO As TypeOfIO
    Protected MustOverride Property ListDeviceDataForCard As List(Of Object)

    Public Sub New()
        Me.m_boolShowDownGrid = True
        Me.m_objDtForDownGrid = New DataTable
    End Sub
    ''' <summary>
    ''' The description is rebuilt on each read and shares the same m_objDtForDownGrid instance that
    ''' the constructor created.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            DownGridProperties.TotalColumns = 1
            DownGridProperties.TotalRows = 1
            DownGridProperties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            DownGridProperties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            DownGridProperties.Data = Me.m_objDtForDownGrid
        End Get
    End Property

    ''' <summary>
    ''' Cell value changes and double-clicks both go to UpdateRelayStatus, and neither event is
    ''' passed to the upper level.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))

        Dim RelayStateChangedHandlDef As New TableGridEventsHandlerDefinition
        RelayStateChangedHandlDef.GridEvent = DataGridViewEvents.CELL_VALUE_CHANGED
        RelayStateChangedHandlDef.EventHandler = AddressOf UpdateRelayStatus
        RelayStateChangedHandlDef.PerformActionInUpperLevel = False
        RelayStateChangedHandlDef.ActionToPerform = ActionToPerformInUpperLevel.NO_ACTION
        TableGridEventListObject.Add(RelayStateChangedHandlDef)

        RelayStateChangedHandlDef = New TableGridEventsHandlerDefinition
        RelayStateChangedHandlDef.GridEvent = DataGridViewEvents.CELL_CONTENT_DOUBLE_CLICK
        RelayStateChangedHandlDef.EventHandler = AddressOf UpdateRelayStatus
        RelayStateChangedHandlDef.PerformActionInUpperLevel = False
        RelayStateChangedHandlDef.ActionToPerform = ActionToPerformInUpperLevel.NO_ACTION
        TableGridEventListObject.Add(RelayStateChangedHandlDef)


    End Sub
    Protected Overridable Sub UpdateRelayStatus(ByVal GridData As GridProperties)

    End Sub
    Private Sub BuildDownGridString()


    End Sub
End Class
