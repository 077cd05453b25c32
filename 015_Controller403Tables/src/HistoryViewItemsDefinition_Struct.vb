' Describes one selectable history-view item and turns its raw controller value into a display
' value. SetDivider must run after ItemTypeGroup is set and before Value is assigned, because the
' setter divides by Divider. An optional convertor set through SetConvertor is applied after that
' division. The Value setter shows the group's not-available marker as "---", except for the
' OUTSIDE_AVG and HISTORY_TIME items.
Imports DalnoMex

Public Structure HistoryViewItemsDefinition_Struct
    Public ItemSelected As YES_NO
    Public ItemType As HISTORY_VIEW_ITEMS
    Public ItemLanguageName As String
    Public ItemName As String
    Public ItemTypeGroup As HISTORY_VIEW_ITEMS_GROUP
    Private Divider As Object
    Private Convertor As ValueConvertor
    Private itemValue As Object
    ''' <summary>
    ''' NAValue stays 0 for the humidity group and the other groups, because SetDivider assigns it
    ''' only for temperature, feed and water.
    ''' </summary>
    Private NAValue As Integer

    Public Sub SetConvertor(ByVal PointerToConvertor As ValueConvertor)
        Me.Convertor = PointerToConvertor
    End Sub

    Public Sub SetDivider()
        Select Case Me.ItemTypeGroup
            Case HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                ' Temperatures are in hundredths, so 2350 becomes 23.5. A raw value of 10000 means
                ' not available.
                Me.Divider = 100.0R
                Me.NAValue = 10000%
            Case HISTORY_VIEW_ITEMS_GROUP.HUMIDITY
                Me.Divider = 10.0R
            Case HISTORY_VIEW_ITEMS_GROUP.FEED, HISTORY_VIEW_ITEMS_GROUP.WATER
                ' Feed and water are in tenths, and -1 means not available.
                Me.Divider = 10%
                Me.NAValue = -1%
            Case Else
                Me.Divider = 1%
        End Select
    End Sub

    Public Property Value() As Object
        Get
            Return Me.itemValue
        End Get
        Set(ByVal Value As Object)
            ' Items whose raw value equals NAValue get "---" and skip both the division and the
            ' convertor.
            If Value = Me.NAValue And (Me.ItemType <> HISTORY_VIEW_ITEMS.OUTSIDE_AVG _
                    And Me.ItemType <> HISTORY_VIEW_ITEMS.HISTORY_TIME) Then
                Me.itemValue = "---"
            Else
                If Me.Convertor Is Nothing Then
                    Me.itemValue = Value / Me.Divider
                Else
                    Me.itemValue = Me.Convertor(Value / Me.Divider)
                End If

                If Me.ItemTypeGroup = HISTORY_VIEW_ITEMS_GROUP.FEED Or _
                        Me.ItemTypeGroup = HISTORY_VIEW_ITEMS_GROUP.WATER Then
                    ' Feed and water are shown as whole-number text. For example, 123.4 shows as
                    ' "123", and 123.6 rounds to "124".
                    Me.itemValue = String.Format("{0:0}", Val(Me.itemValue))
                End If
            End If
        End Set
    End Property
End Structure
