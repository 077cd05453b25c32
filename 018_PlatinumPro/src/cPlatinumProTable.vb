' Base table for this controller family that links a table to the shared configuration manager and
' sends data copying to direction-specific overridable handlers. Assigning Configurator also
' caches the program setup, IO map and hardware setup that it returns. TableSize derives the row
' count and resizes the conversion buffer. CopyData records the direction and then calls the
' transmit or receive handler, which subclasses override.
Imports DalnoMex
Imports SolnoLio
Imports ControllerConfiguration
Public Class cPlatinumProTable
    Inherits cPlatinumTable

#Region " Member Variables "
    ''' <summary>
    ''' The array is indexed by the numeric value of DataDirection: 0 runs CopyDataForTransmit and 1
    ''' runs CopyDataForReceive. The handlers take no parameter, which VB's relaxed delegate
    ''' conversion allows; they can read the direction from m_enumDataDirection.
    ''' </summary>
    Protected m_objCopyData() As Action(Of DataDirection) = {AddressOf CopyDataForTransmit, AddressOf CopyDataForReceive}
    Protected m_enumZoneInletOpMode As ZoneInletOperationMode = ZoneInletOperationMode.UseZoneOperationMode

    ''' <summary>Configuration/Setiings Manager</summary>
    Protected m_objConfigurator As clsControllerConfiguratorManager
    Protected m_objProgramSetup As cProgramConfigData
    Protected m_objIOMap As IOMap
    Protected m_objHardwareSetup As CardsConfigData

    Protected m_objDevicesGroupsManager As DevicesGroupsManager.cDevicesGroupsManager
    Protected m_intCardTotalChannels As Int16

    Protected m_enumDataDirection As DataDirection

#End Region

#Region " Properties "

    Public Property Configurator() As clsControllerConfiguratorManager
        Get
            Return m_objConfigurator
        End Get
        Set(ByVal value As clsControllerConfiguratorManager)
            ' Each assignment has its own Try so one failure is logged and does not stop the
            ' others. If the manager is Nothing, each GetConfiguration call throws and is logged,
            ' and the cached setups keep their previous values.
            Try
                m_objConfigurator = value
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", m_intControllerID, m_intTableCommandID, "While tring to assign Manager:" & vbNewLine & ex.ToString, 0, False, "", False)
            End Try
            Try
                m_objProgramSetup = m_objConfigurator.GetConfiguration(ConfigurationType.Program_Config)
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", m_intControllerID, m_intTableCommandID, "While tring to assign Program Setup:" & vbNewLine & ex.ToString, 0, False, "", False)
            End Try
            Try
                m_objIOMap = m_objConfigurator.GetConfiguration(ConfigurationType.IOMap)
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", m_intControllerID, m_intTableCommandID, "While tring to assign IO Map:" & vbNewLine & ex.ToString, 0, False, "", False)
            End Try
            Try
                m_objHardwareSetup = m_objConfigurator.GetConfiguration(ConfigurationType.System)
            Catch ex As Exception
                Utilities.WriteErrorToFile(Me.GetType.Name, "Configurator", m_intControllerID, m_intTableCommandID, "While tring to assign Hardware Setup:" & vbNewLine & ex.ToString, 0, False, "", False)
            End Try
        End Set
    End Property

    Public Property DevicesGroupsManager() As DevicesGroupsManager.cDevicesGroupsManager
        Get
            Return m_objDevicesGroupsManager
        End Get
        Set(ByVal value As DevicesGroupsManager.cDevicesGroupsManager)
            m_objDevicesGroupsManager = value
        End Set
    End Property

    Public Property ZoneInletOpMode() As ZoneInletOperationMode
        Get
            Return m_enumZoneInletOpMode
        End Get
        Set(ByVal value As ZoneInletOperationMode)
            m_enumZoneInletOpMode = value
        End Set
    End Property


#End Region

    Public Overrides Property TableSize() As Integer
        Get
            Return m_intTotalTableDataSize
        End Get
        Set(ByVal value As Integer)
            m_intTotalTableDataSize = value
            'This Value increas according to recieved table-Size Message.
            'After receiving it once the command can be re-used by reset-updateIndexex field

            If m_boolReadTableSizeFromController And m_intRecordSize > 0 Then m_intTableTotalRows = m_intTotalTableDataSize / m_intRecordSize

            ' ReDim creates a new array with an upper bound equal to the byte count, so 120 bytes
            ' gives indices 0 to 120. Earlier buffer contents are discarded.
            ReDim conv_buf(m_intTotalTableDataSize)
        End Set
    End Property


    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The direction is stored before the handler runs because the parameterless handlers can
        ' only get it from this field.
        m_enumDataDirection = data_direction
        ' The direction's numeric value must be 0 or 1 to index the handler array.
        m_objCopyData(data_direction).Invoke(data_direction)
    End Sub

    ''' <summary>
    ''' Empty by default, so a table that does not override it transmits nothing.
    ''' </summary>
    Protected Overridable Sub CopyDataForTransmit()
    End Sub

    Protected Overridable Sub CopyDataForReceive()
    End Sub

End Class
