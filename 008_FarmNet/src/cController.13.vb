''' <summary>
''' The collect manager the site hands the house it collects next.
''' </summary>
Partial Public MustInherit Class cController

    Public Sub SetCollectManagerObject(ByVal CollectManager As clsHistoryCollectManager)
        m_objCollectManager = CollectManager
    End Sub

End Class
