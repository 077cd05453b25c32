Imports SolnoLio
Public Class NewHistoryWater : Inherits PlatinumHistoryWater

    Public Sub New()
        ' The command ID is set before the table is created.
        m_intTableCommandID = TableCommandsIDs.WaterHistory

        'add X columns to the history table
        Me.CreateHistoryDBTable()
    End Sub


End Class
