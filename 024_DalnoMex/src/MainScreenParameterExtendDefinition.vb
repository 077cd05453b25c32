''' <summary>
''' Holds one main-screen parameter's display settings and a value per controller, read and written
''' through the default indexed property keyed by controller number.
''' </summary>
Public Class MainScreenParameterExtendDefinition
	Public Key As MainScreenParametersKeys
	Public Name As String
	Public AllLanguageNames As List(Of String)
	Public DisplayStatus As Boolean
	Public IndexInGrid As Integer
	Public AllwayDisplay As Boolean
	Public IsRelevent As Boolean
	Public ReleventInfo As String
	Public Type As ParameterType


	Default Public Property Value(controllerNumber As Byte) As Object
		Get
			If ValuesList.Keys.Contains(controllerNumber) Then
				Return ValuesList(controllerNumber)
			Else
				' A controller with no stored value reads as an empty string, not Nothing.
				Return ""
			End If
		End Get
		Set(value As Object)
			Try
				If ValuesList.Keys.Contains(controllerNumber) Then
					ValuesList(controllerNumber) = value
				Else
					ValuesList.Add(controllerNumber, value)
				End If
			Catch ex As Exception
			End Try
		End Set
	End Property

	''' <summary>
	''' Keyed and kept in ascending order by controller number.
	''' </summary>
	Private ValuesList As New SortedList(Of Byte, Object)

End Class
