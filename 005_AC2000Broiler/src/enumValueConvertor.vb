''' <summary>
''' A delegate for functions that take any value and return a converted Object.
''' </summary>
Public Delegate Function ValueConvertor(ByVal ValToConvert As Object) As Object
