' Keeps an ordered list of CardAttribute records, looked up by position or by card kind. Lookups
' by kind return the first matching record and throw InvalidOperationException when none matches.
Imports TeldaRo
Public Class CardsConfigData
    Private m_listObjCardMap As List(Of CardAttribute)

    Public Sub New()
        Me.m_listObjCardMap = New List(Of CardAttribute)
    End Sub

    Public Property CardsMap() As List(Of CardAttribute)
        Get
            Return Me.m_listObjCardMap
        End Get
        Set(ByVal value As List(Of CardAttribute))
            ' Clears and refills the existing list rather than swapping the reference, so a list
            ' obtained earlier from the getter sees the new contents.
            Me.m_listObjCardMap.Clear()
            Me.m_listObjCardMap.AddRange(value)
        End Set
    End Property

    Public ReadOnly Property TotalCards() As Short
        Get
            ' Yields the highest index, not the count: eight cards give 7, an empty list gives -1.
            Return Me.m_listObjCardMap.Count - 1
        End Get
    End Property
    Default Public Property CardAttribute(ByVal index As Short) As CardAttribute
        Get
            Return Me.m_listObjCardMap.Item(index)
        End Get
        Set(ByVal value As CardAttribute)
            Me.m_listObjCardMap.Item(index) = value
        End Set
    End Property

    Default Public Property CardAttribute(ByVal card As CARD_KIND) As CardAttribute

        Get
            Return Me.m_listObjCardMap.First(Function(x) x.CardKind = card)
        End Get
        Set(ByVal value As CardAttribute)
        End Set
    End Property

    Public Function GetCardAttribute(ByVal card As CARD_KIND) As CardAttribute
        Return Me.m_listObjCardMap.First(Function(x) x.CardKind = card)
    End Function

    Public Function GetCardAttribute(ByVal card As CARD_KIND, ByVal add As Byte) As CardAttribute
        ' Both kind and slot number must match, so two cards of one kind are told apart by slot.
        Return Me.m_listObjCardMap.First(Function(x) x.CardKind = card And x.CardSlotNumber = add)
    End Function
    Public Sub Add(ByVal item As CardAttribute)
        Me.m_listObjCardMap.Add(item)
    End Sub
End Class
