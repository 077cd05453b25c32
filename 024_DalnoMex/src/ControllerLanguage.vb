' Pairs a selected Lang with a key and a string list; the constructor creates the list empty and
' leaves key unset.
Imports TeldaRo
Public Structure ControllerLanguage
    Public key As String
    Public SelectedLanguage As Lang
    Public KeyLanguagesStr As List(Of String)
    Public Sub New(ByVal DisplayedLanguage As Lang)
        Me.SelectedLanguage = DisplayedLanguage
        Me.KeyLanguagesStr = New List(Of String)
    End Sub

End Structure
