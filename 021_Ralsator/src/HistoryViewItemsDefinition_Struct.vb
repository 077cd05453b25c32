' Holds one history-view item: a raw value scaled by a divisor chosen from ItemTypeGroup,
' optionally passed through a ValueConvertor, or the text "---" when the raw value equals the
' group's not-available marker. SetDivider must run after ItemTypeGroup is set and before Value is
' assigned, because the setter reads both Divider and NAValue.
Option Explicit On

Imports DalnoMex

Public Structure HistoryViewItemsDefinition_Struct

#Region "Structure Members"
    Public ItemSelected As YES_NO
    Public ItemType As HISTORY_VIEW_ITEMS
    Public ItemName As String
    Public ItemLanguageName As String
    Public ItemTypeGroup As HISTORY_VIEW_ITEMS_GROUP
    Private Divider As Object
    Private Convertor As ValueConvertor

#End Region 'Structure Members
#Region "Structure Subroutines"
    Public Sub SetConvertor(ByVal PointerToConvertor As ValueConvertor)
        Convertor = PointerToConvertor
    End Sub


    ''' <summary>
    ''' Temperature and humidity are divided by 10, so raw 235 is stored as 23.5. Case Else sets no
    ''' marker, so NAValue keeps its earlier value, which is zero on a new structure.
    ''' </summary>
    Public Sub SetDivider()
        Select Case Me.ItemTypeGroup
            Case HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                Divider = 10.0
                NAValue = 1000
            Case HISTORY_VIEW_ITEMS_GROUP.HUMIDITY
                Divider = 10.0
                NAValue = -10
            Case HISTORY_VIEW_ITEMS_GROUP.WATER, HISTORY_VIEW_ITEMS_GROUP.FEED
                Divider = 1
                NAValue = -1
            Case HISTORY_VIEW_ITEMS_GROUP.LEVEL
                Divider = 1
                NAValue = 100
            Case Else
                Divider = 1
        End Select


    End Sub

#End Region 'Structure Subroutines
    Private itemValue As Object
    Private NAValue As Int32

    Public Property Value As Object
        Get
            Return itemValue
        End Get
        Set(ByVal value)
            ' GROWTH_DAY and HISTORY_TIME items are never replaced by "---".
            If (value = NAValue) And
                (ItemType <> HISTORY_VIEW_ITEMS.GROWTH_DAY And
                ItemType <> HISTORY_VIEW_ITEMS.HISTORY_TIME) Then
                itemValue = "---"
            Else
                If Convertor Is Nothing Then
                    itemValue = value/Divider
                Else
                    ' The convertor receives the value after division, so it works on scaled
                    ' units, not raw ones.
                    itemValue = Convertor.Invoke(value/Divider)
                End If
            End If
        End Set
    End Property

End Structure
