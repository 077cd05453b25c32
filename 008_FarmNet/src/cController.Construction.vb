Imports DalnoMex

''' <summary>
''' Construction (the site creates each controller with the communication's MessageAssembly, which
''' its tables send through) and the collect manager the site hands the house it collects next.
''' </summary>
Partial Public MustInherit Class cController

    Public Sub New()
        ' One last-collect time a kind of data (DataToCollect), read and set by LastCollectTime.
        m_structMainScreenLastCollect = New List(Of LastCollectData)
        For Each kind As DataToCollect In [Enum].GetValues(GetType(DataToCollect))
            m_structMainScreenLastCollect.Add(New LastCollectData)
        Next
        m_structSpecialLastCollect = New LastCollectData
    End Sub

    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        Me.New()
        m_objCommincationMessageAssembly = _objCommincationMessageAssembly
        m_objHistoryDBManager = New clsHistoryTableReadManager(Me, m_boolLogReadHistory)
    End Sub

    Public Sub SetCollectManagerObject(ByVal CollectManager As clsHistoryCollectManager)
        m_objCollectManager = CollectManager
        ' The collect's tables, made next with these preferences, save through the collect manager,
        ' not through the screen's manager a history opened on screen left here (its data is freed).
        CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objCollectManager.SaveHistoryDB
    End Sub

End Class
