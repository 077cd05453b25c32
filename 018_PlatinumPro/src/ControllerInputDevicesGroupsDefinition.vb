' Input version of the device group definition table. It reuses the output table's record layout
' and setup, with its own command ID and direction flag.
Imports DalnoMex
Public Class ControllerInputDevicesGroupsDefinition
    Inherits ControllerOutputDevicesGroupsDefinition
    Public Sub New()
        m_intTableCommandID = 35
        m_intInputOrOutput = INPUT
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This comes after the base call, which picks the version from the memory version, so
        ' input groups always end up on version 1.
        m_enumTableVersion = TableVersion.Version1
    End Sub
End Class
