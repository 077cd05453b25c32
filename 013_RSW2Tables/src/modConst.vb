''' <summary>
''' Public day limits: MAX_DAY_NEW raises the 400 ceiling to 999.
''' </summary>
Public Module modConst
    Public Const MAX_DAY = 400

    Public Const MAX_DAY_NEW = 999
End Module
