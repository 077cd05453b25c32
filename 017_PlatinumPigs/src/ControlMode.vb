''' <summary>
''' The pig controller's control mode table (43): the Controller_403_Tables table unchanged, on the
''' same Setup related table cControl_PlatinumPigs hands it; nothing is overridden.
''' </summary>
Public Class ControlMode
    Inherits Controller_403_Tables.ControlMode

End Class
