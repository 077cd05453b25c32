' Device map table that holds per-device configuration records and serves as the base for the
' input map. InitializeTable sets the record size from the memory version, and CopyData uses the
' same version split to choose its copy routine.
Imports DalnoMex
Partial Public Class ControllerOutputDeviceMap
    Inherits ConfigurationData
    Protected m_structDeviceMap As DeviceConfigData
    Protected m_boolForOutput As Boolean = True
    Public Sub New()
        m_intTableCommandID = 28
        m_listObjOutputConfigData = New List(Of DeviceConfigData)
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listObjInputConfigData = New List(Of DeviceConfigData)
        ' The input map keeps the fixed record size from its own constructor. Comparing the type
        ' name as a string means renaming that class would silently apply the sizing below to it.
        If Me.GetType().Name = "ControllerInputDevicesMap" Then Exit Sub
        Select Case m_intMemoryVersion
            'Goin down to version 0 - This is the 1st Version
            Case 0 To 7
                ' Memory versions 0 through 7 drop 9 bytes from the structure size and later
                ' versions drop 4; the extra 1 removed afterwards makes the totals 10 and 5.
                m_intRecordSize = DalnoMex.Utilities.sizeof(m_structDeviceMap) - 9
            Case Else
                m_intRecordSize = DalnoMex.Utilities.sizeof(m_structDeviceMap) - 4
        End Select
        m_intRecordSize -= 1
    End Sub

    ''' <summary>
    ''' Memory versions 0 through 7 use the first copy layout and all later ones use the second,
    ''' matching the record-size split in InitializeTable.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case m_intMemoryVersion
            'Goin down to version 0 - This is the 1st Version
            Case 0 To 7
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer2(data_direction)
        End Select
    End Sub

End Class
