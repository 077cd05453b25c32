' Rebuilds the vent and curtain level table for a layout with no zone inlet columns, where
' curtains come first. InitializeTable recounts the columns after the base run. CopyDataForReceive
' parses each device record from conv_buf. SetDevicesColumnIndex then gives every parsed device
' its grid column and fills the sorted list that the base class displays and edits.
' SetDevicesColumnIndex uses the counts that InitializeTable leaves in the m_intNumberOf fields as
' column offsets, so InitializeTable must run before data is received.
Imports DalnoMex.Utilities

Public Class VentAndCurtainLevelsBro
    Inherits VentAndCurtainLevelsLayer


    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Runs the base count first, then resets the total to the single level column so only inlet,
    ''' attic, tunnel and curtain groups are counted here. Zone inlet columns counted by the base
    ''' are left out of the total.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTableTotalColumns = 1

        m_intRecordSize = 34


        If m_objProgramSetup.MinimumVentilation = YES_NO.YES Then

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.InletOpen, TypeOfIO.Digital_Output) Then

                ' All inlet devices share one column, so the count is 1 however many are
                ' connected.
                m_intNumberOfVent = 1
                m_intTableTotalColumns += m_intNumberOfVent

            End If

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.AtticOpen, TypeOfIO.Digital_Output) Then

                m_intNumberOfAttic = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.AtticOpen, TypeOfIO.Digital_Output)
                m_intTableTotalColumns += m_intNumberOfAttic

            End If

        End If

        ' Tunnel columns are counted when either tunnel ventilation or side vents are on, and only
        ' if a tunnel device is connected.
        If m_objProgramSetup.TunnelVentilation = YES_NO.YES Or m_objProgramSetup.SideVentSelection = DalnoMex.SIDE_VENT.On Then


            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.TunnelOpen, TypeOfIO.Digital_Output) Then

                m_intNumberOfTunnel = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.TunnelOpen, TypeOfIO.Digital_Output)

                m_intTableTotalColumns += m_intNumberOfTunnel

            End If

        End If

        If m_objProgramSetup.NaturalVentilation = YES_NO.YES Or m_objProgramSetup.NaturalVentilation = YES_NO.YES Or m_objProgramSetup.NaturalVentilation = YES_NO.NO_Curt Then

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.CurtainOpen, TypeOfIO.Digital_Output) Then

                m_intNumberOfCurtains = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.CurtainOpen, TypeOfIO.Digital_Output)
                m_intTableTotalColumns += m_intNumberOfCurtains

            End If

        End If

        ' Each column is one 34-byte record. For example, 1 level column plus 2 curtains, 1 attic,
        ' 1 inlet and 2 tunnels gives 7 columns, 238 bytes and 6 device records to read.
        m_intTotalTableDataSize = m_intTableTotalColumns * m_intRecordSize
        m_intTotalDevicesForRead = m_intTableTotalColumns - 1


    End Sub

    Protected Overrides Sub CopyDataForReceive()

        Dim index As Integer = DEVICES_START_COLUMN
        Dim intDevice As Integer

        Dim structDevice As VentAndCurtain
        Dim uintVentCurtainType As UInteger
        Dim strGroup As String = ""
        Dim byte01 As Byte
        Dim bytTargetPosition As Byte

        Try

            For intDevice = 0 To m_intTotalDevicesForRead - 1

                structDevice = New VentAndCurtain(30)

                ElementConverterA(conv_buf, uintVentCurtainType, DataDirection.FromConvBufferToInternalVar, index)

                structDevice.VentType = uintVentCurtainType

                If structDevice.VentType <> NOT_CONNECTED_IO Then strGroup = m_objDevicesGroupsManager.GroupKeyName(structDevice.VentType)

                ' Records the device number of the first curtain and first tunnel device seen, so
                ' SetDevicesColumnIndex knows where each group begins.
                Select Case strGroup
                    Case "CurtainOpen"

                        If m_intFirstCurtainDeviceNumber = 0 Then m_intFirstCurtainDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType)

                    Case "TunnelOpen"

                        If m_intFirstTunnelDeviceNumber = 0 Then m_intFirstTunnelDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType)


                End Select


                For byte01 = 1 To 30

                    ElementConverterA(conv_buf, bytTargetPosition, DataDirection.FromConvBufferToInternalVar, index)
                    structDevice.listTargetPosition.Add(bytTargetPosition)

                Next

                If structDevice.VentType <> NOT_CONNECTED_IO Then
                    GetGridColumnHeaderString(structDevice.VentType, structDevice.DeviceColumnHeader)
                Else
                    structDevice.DeviceColumnHeader = "Inlet Avg."
                End If

                m_listStructVentAndCurtain.Add(structDevice)

            Next

            SetDevicesColumnIndex()

        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Lays out columns as curtains, attic, inlet, then tunnels, unlike the base order. With 2
    ''' curtains, 1 attic, 1 inlet and 2 tunnels, the curtains take columns 1 and 2, attic 3, inlet
    ''' 4 and the tunnels 5 and 6.
    ''' </summary>
    Protected Overrides Sub SetDevicesColumnIndex()

        Dim byte02 As Byte
        Dim structDevice As VentAndCurtain
        Dim bytColIndex As Byte = DEVICES_START_COLUMN
        Dim strGroup As String = ""

        For Each structDevice In m_listStructVentAndCurtain

            If structDevice.VentType = NOT_CONNECTED_IO Then
                bytColIndex = DEVICES_START_COLUMN
                strGroup = ""
            Else
                strGroup = m_objDevicesGroupsManager.GroupKeyName(structDevice.VentType)
            End If

            Select Case strGroup

                Case GroupsKeywordsForSendToMenu.CurtainOpen

                    ' byte02 is one counter shared by curtains and tunnels. It restarts at the
                    ' first device of each group, so each group numbers its own columns from zero.
                    If m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType) = m_intFirstCurtainDeviceNumber Then byte02 = 0
                    bytColIndex = 1 + byte02
                    byte02 += 1

                Case GroupsKeywordsForSendToMenu.AtticOpen

                    bytColIndex = 1 + m_intNumberOfCurtains

                Case GroupsKeywordsForSendToMenu.InletOpen

                    bytColIndex = 1 + m_intNumberOfCurtains + m_intNumberOfAttic

                Case GroupsKeywordsForSendToMenu.TunnelOpen

                    If m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType) = m_intFirstTunnelDeviceNumber Then byte02 = 0
                    bytColIndex = 1 + m_intNumberOfCurtains + m_intNumberOfAttic + m_intNumberOfVent + byte02
                    byte02 += 1

            End Select


            structDevice.DeviceColumnIndex = bytColIndex
            ' SortedList.Add throws if two devices end up with the same column index.
            m_SortedstructVentAndCurtain.Add(bytColIndex, structDevice)

        Next


    End Sub


End Class
