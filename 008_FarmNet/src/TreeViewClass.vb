''' <summary>
''' The state of the tables tree of the setting screen: the house whose tables it shows and the
''' menu and table last chosen in it. The main window resets it when another house is selected
''' and fills it again from the site's house in focus.
''' </summary>
Friend Module TreeViewClass
    Friend TablesState As New TreeViewTablesState
End Module

Friend Class TreeViewTablesState
    Public ControllerNumber As Integer = -1
    Public MenuKey As String = ""
    Public TableKey As String = ""
    Public TableName As String = ""

    Public Sub Reset()
        ControllerNumber = -1
        MenuKey = ""
        TableKey = ""
        TableName = ""
    End Sub

    Public Sub Populate(ByVal Site As clsSite, Optional ByVal SelectedMenuKey As String = "", Optional ByVal SelectedTableKey As String = "", Optional ByVal SelectedTableName As String = "")
        If Site IsNot Nothing AndAlso Site.m_objHouseInFocus IsNot Nothing Then
            ControllerNumber = Site.m_objHouseInFocus.Value.ControlNumber
        End If
        MenuKey = SelectedMenuKey
        TableKey = SelectedTableKey
        TableName = SelectedTableName
    End Sub
End Class
