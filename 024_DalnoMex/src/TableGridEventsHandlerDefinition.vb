''' <summary>
''' Describes how a grid event is handled: its handler, whether and what action runs at the upper
''' level, and target columns, rows and data, whose lists only the constructor creates.
''' </summary>
Public Structure TableGridEventsHandlerDefinition
    Public GridEvent As DataGridViewEvents
    Public EventHandler As Action(Of Object)
    Public PerformActionInUpperLevel As Boolean
    Public ActionToPerform As ActionToPerformInUpperLevel
    Public ActionColumns As List(Of Integer)
    Public ActionRows As List(Of Integer)
    Public ActionData As List(Of Object)
    Sub New(ByVal dummy As Byte)
        Me.ActionColumns = New List(Of Integer)
        Me.ActionRows = New List(Of Integer)
        Me.ActionData = New List(Of Object)
    End Sub
End Structure
