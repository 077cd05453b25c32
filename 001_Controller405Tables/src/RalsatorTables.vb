''' <summary>
''' The 4.05 tables that are the 2.23 ones (Ralsator) under the names FarmNet's cControl_405 and
''' cControl_409 ask of Controller_405_Tables: same command, layout and grid.
''' </summary>
Public Class HumidityTreatment
    Inherits Ralsator.HumidityTreatment
End Class

Public Class NippleFlush
    Inherits Ralsator.NippleFlush
End Class

Public Class CurtainSetup
    Inherits Ralsator.CurtainSetup
End Class
