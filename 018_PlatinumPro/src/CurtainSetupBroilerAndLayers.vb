''' <summary>
''' Two empty subclasses of CurtainSetup that add no members and inherit all base behavior
''' unchanged.
''' </summary>
Public Class CurtainSetupBroiler
    Inherits CurtainSetup

End Class
Public Class CurtainSetupLayers
    Inherits CurtainSetup

End Class
