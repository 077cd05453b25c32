Namespace General

    ''' <summary>
    ''' The breeder's main screen is the AC2000 main screen table (same command and layouts; weight
    ''' 0, 1 and 2 are male, female and mixed); the breeder reads its record as MainScreen.
    ''' </summary>
    Public Class MainScreen
        Inherits AC2000_Broiler.MainScreen

        Public ReadOnly Property MainScreen As MainScreen_Struct
            Get
                Return l
            End Get
        End Property

    End Class

End Namespace
