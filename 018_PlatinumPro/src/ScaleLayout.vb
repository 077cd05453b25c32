Imports DalnoMex

''' <summary>
''' The scale layout of the Platinum Pro: what stands on each scale channel (command 56), the same
''' table as Ralsator's ScaleLayout. The factory hands in the memory version, which the layout
''' keeps for InitializeTable.
''' </summary>
Public Class ScaleLayout
    Inherits Ralsator.ScaleLayout

    Public Sub New(ByVal memory_version As Memory_Version)
        MyBase.New()
        m_intMemoryVersion = memory_version
    End Sub

End Class
