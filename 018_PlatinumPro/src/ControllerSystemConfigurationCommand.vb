' Controller system (card) configuration table. InitializeTable sets both the table version and
' the record size from the memory version. CopyData then uses that table version to choose the
' copy layout, so InitializeTable must run before CopyData.
Imports DalnoMex
Partial Public Class ControllerSystemConfigurationCommand
    Inherits ConfigurationData

    Dim m_structCardConfigData As CardAttribute
    Public Sub New()
        m_intTableCommandID = 14
        m_listObjSystemConfigData = New CardsConfigData()
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case m_intMemoryVersion
            'Goin down to version 0 - This is the 1st Version
            Case 0 To 7
                m_enumTableVersion = TableVersion.Version1
                ' Older memory versions use a fixed 4-byte record, while newer ones use the size
                ' of the card attribute structure.
                m_intRecordSize = 4
            Case Else
                m_enumTableVersion = TableVersion.Version2
                m_intRecordSize = DalnoMex.Utilities.sizeof(m_structCardConfigData)
        End Select

    End Sub

    ''' <summary>
    ''' Table_Version values other than 1 or 2 match no case, so nothing is copied.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

End Class
