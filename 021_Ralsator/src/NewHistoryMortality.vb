' Reuses inherited mortality history, taking its command ID from
' Table_Number_List.History_Mortality.
Imports SolnoLio

Public Class NewHistoryMortality
    Inherits PlatinumHistoryMortality
    Public Sub New()
        m_intTableCommandID = Table_Number_List.History_Mortality
    End Sub
End Class
