' Device group definition table that holds a list of group records, defaulting to the output
' direction. The constructor fixes the record size, and InitializeTable maps the memory version
' onto a table version. The input subclass changes the command ID and direction.
Imports DalnoMex
Partial Public Class ControllerOutputDevicesGroupsDefinition
    Inherits ConfigurationData
    ''' <summary>
    ''' Direction flag values stored in m_intInputOrOutput.
    ''' </summary>
    Protected Const INPUT As Byte = 0
    Protected Const OUTPUT As Byte = 1

    Protected m_StructDeviceMap As DeviceGroupDefinition
    Protected m_intInputOrOutput As Byte
    Public Sub New()
        m_intTableCommandID = 33
        m_listDeviceGroupDefinition = New List(Of DeviceGroupDefinition)
        ' Record size is the group structure size less one byte and does not depend on the memory
        ' version.
        m_intRecordSize = Utilities.sizeof(m_StructDeviceMap) - 1
        m_intInputOrOutput = OUTPUT
        m_boolReadTableSizeFromController = True
    End Sub

    ''' <summary>
    ''' Returns the group list whatever type is requested, unlike the base lookup, which returns
    ''' Nothing for unmatched types.
    ''' </summary>
    Public Overrides Function GetConfiguration(ByVal ConfigurationType As ConfigurationType) As Object
        Return m_listDeviceGroupDefinition
    End Function

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case m_intMemoryVersion
            'Goin down to version 0 - This is the 1st Version
            Case 0 To 7
                m_enumTableVersion = TableVersion.Version1
            Case Else
                m_enumTableVersion = TableVersion.Version2
        End Select
    End Sub
End Class
