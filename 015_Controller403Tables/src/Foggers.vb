''' <summary>
''' The 4.03 Foggers table is the 2.23 one (Ralsator.Foggers), which the 4.03 device menu opens;
''' this gives it the name in this part that FarmNet's 4.03/4.05 controllers test it by.
''' </summary>
Public Class Foggers
    Inherits Ralsator.Foggers
End Class
