Imports DalnoMex

''' <summary>
''' One item of the History Setup table: its name, selection and type group. Value scales the raw
''' reading by the group's divider, passes it through the convertor set for the group, and shows
''' "---" for the not-available marker. Written from HistoryViewItemsDefinition and HistoryView.
''' </summary>
Public Structure HistoryViewItemsDefinition_Struct
    Public ItemSelected As YES_NO
    Public ItemName As String
    Public ItemLanguageName As String
    Public ItemTypeGroup As modConsts.HISTORY_VIEW_ITEMS_GROUP
    Private Divider As Object
    Private Convertor As modConsts.ValueConvertor
    Private itemValue As Object
    Private NAValue As Integer

    Public Sub SetConvertor(ByVal PointerToConvertor As modConsts.ValueConvertor)
        Me.Convertor = PointerToConvertor
    End Sub

    Public Sub SetDivider()
        Select Case Me.ItemTypeGroup
            Case modConsts.HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                Me.Divider = 10.0R
                Me.NAValue = 1000
            Case modConsts.HISTORY_VIEW_ITEMS_GROUP.HUMIDITY
                Me.Divider = 10.0R
                Me.NAValue = -10
            Case modConsts.HISTORY_VIEW_ITEMS_GROUP.WATER, modConsts.HISTORY_VIEW_ITEMS_GROUP.FEED
                Me.Divider = 1
                Me.NAValue = -1
            Case Else
                Me.Divider = 1
                Me.NAValue = Integer.MinValue
        End Select
    End Sub

    Public Property Value() As Object
        Get
            Return Me.itemValue
        End Get
        Set(ByVal Value As Object)
            If Me.Divider Is Nothing Then SetDivider()
            If Value = Me.NAValue Then
                Me.itemValue = "---"
            ElseIf Me.Convertor Is Nothing Then
                Me.itemValue = Value / Me.Divider
            Else
                Me.itemValue = Me.Convertor(Value / Me.Divider)
            End If
        End Set
    End Property
End Structure
