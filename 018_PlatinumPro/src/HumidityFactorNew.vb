' Same humidity factor table, bound to command 273 instead of 16.
Option Explicit On
Public Class HumidityFactorNew
    Inherits HumidityFactor

    Public Sub New()

        MyBase.New()
        m_intTableCommandID = 273


    End Sub


End Class
