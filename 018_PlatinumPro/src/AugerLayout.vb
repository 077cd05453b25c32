' Sets up a connection table in which devices of the "Auger" group, on digital-output cards, are
' the slave side and devices of the "Silo" group are the masters. The constructor fixes the
' command ID and the groups, and InitializeTable sets the column header texts after the base
' initialization.
Imports DalnoMex

Public Class AugerLayout
    Inherits ConnectDeviceToDeviceTableBaseClass

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 215
        m_enumSlaveDeviceCardKind = CARD_KIND.DIGITAL_OUTPUT
        m_strSlaveDeviceGroupName = "Auger"
        m_listStrMasterDevicesGroups.AddRange({"Silo"})

        m_boolDisplayMasterMaxDevices = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The Auger display name is looked up as an output group and the Silo name as an input
        ' group, and the Auger name is also used for the slave selection column.
        m_strSlaveDeviceGroupDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay("Auger", TypeOfIO.Output)
        MASTER_DEVICE_COLUMN_HEADER_TEXT = m_objDevicesGroupsManager.GroupNameForDisplay("Silo", TypeOfIO.Input)
        SLAVE_DEVICE_SELECT_COLUMN_HEADER_TEXT = m_strSlaveDeviceGroupDisplayName
        DEVICE_NUMBER_COLUMN_HEADER_TEXT = Language("PP_Device") & " " & Language("PP_Number")

    End Sub


End Class
