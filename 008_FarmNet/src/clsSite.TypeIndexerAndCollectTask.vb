Imports DalnoMex

Partial Friend Class clsSite

    ''' <summary>
    ''' True if the given type exists in the site (Me(type)); the list form takes several.
    ''' </summary>
    Default Public ReadOnly Property ControllerTypeExistInSite(ByVal TypeOfController As ControllerType) As Boolean
        Get
            Return ControllerTypeExistInSite(New ControllerType() {TypeOfController})
        End Get
    End Property

    ''' <summary>
    ''' The collect task's body (StartCollectStateMachine runs it on the thread pool): the collect
    ''' state machine, under the watchdog token made for this collect.
    ''' </summary>
    Private Sub RunCollectTask()
        CollectStateMachine(m_objCollectTaskCancelToken.Token)
    End Sub

End Class
