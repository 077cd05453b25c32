''' <summary>
''' Pairs a control name and a field name with an untyped value.
''' </summary>
Public Structure MainScreenUIControlsAccess
    Public ControlName As String
    Public ControlFieldName As String
    Public value As Object

End Structure
