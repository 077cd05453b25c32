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

End Class
