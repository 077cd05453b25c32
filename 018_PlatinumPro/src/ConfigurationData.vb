Imports DalnoMex
Imports SolnoLio
''' <summary>
''' Base for the configuration tables. Each subclass fills one of the four lists below, and the
''' lists it does not fill stay Nothing.
''' </summary>
Public Class ConfigurationData
    Inherits cEmptyTable
    Public Enum ConfigurationType
        [System]
        Output
        Input
        GroupDefinition
        SystemConfigurationType = [System]
        OutputDevicesType = Output
        InputDevicesType = Input
        OutputDevicesGroupType = GroupDefinition
    End Enum

    ''' <summary>Holds the number of elements in the Input, Output or Group Defintion table
    ''' You should Initialize your class-instance to know which table type it is representing</summary>
    Protected m_intTotalElements As Int16
    ''' <summary>Fill with System Config Data (IOT Prog) for Controller Hardware/Software Configuration</summary>
    Protected m_listObjSystemConfigData As CardsConfigData
    ''' <summary>Fill with Output/Input Device Configuration (OutputMap/InpuMap) for Configuration of each Device(Relay/D-IN/Expander Channel/Virtual)</summary>
    Protected m_listObjOutputConfigData As List(Of DeviceConfigData)
    Protected m_listObjInputConfigData As List(Of DeviceConfigData)
    Protected m_listDeviceGroupDefinition As List(Of DeviceGroupDefinition)

    Public Sub New()
        ' Starts as Version1. Subclasses set the real version in InitializeTable from the memory
        ' version.
        m_enumTableVersion = TableVersion.Version1
    End Sub

    ''' <summary>Sets the number of elements/bytes per each Total-Table-Size.</summary>
    ''' <param name="value">Size in Byte of the total data of the table</param>
    ''' <remarks>Although the class is aimed to hold various tables types, and each type has its on size-value.
    ''' This class is aimed to expose a single table in a given time frame, therfore having only a single total-elements value</remarks>
    Public Overrides Property TableSize() As Integer
        Get
            Return m_intTotalTableDataSize
        End Get
        Set(ByVal value As Integer)
            ' The element count is recomputed only once a record size is known. "/" divides as
            ' floating point and the result is rounded into an Int16, so 40 bytes at 4 per record
            ' gives 10. Totals above 32767 elements overflow.
            m_intTotalTableDataSize = value
            'This Value increas according to recieved table-Size Message.
            'After receiving it once the command can be re-used by reset-updateIndexex field
            If m_intRecordSize > 0 Then m_intTotalElements = value / m_intRecordSize
        End Set
    End Property

    Public ReadOnly Property TotalElements() As Integer
        Get
            Return m_intTotalElements
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored list itself, so callers see later changes to it. An unknown type, or a
    ''' type this instance never filled, gives Nothing.
    ''' </summary>
    Public Overridable Function GetConfiguration(ByVal ConfigurationType As ConfigurationType) As Object
        Select Case ConfigurationType
            Case ConfigurationType.System
                Return m_listObjSystemConfigData
            Case ConfigurationType.Output
                Return m_listObjOutputConfigData
            Case ConfigurationType.Input
                Return m_listObjInputConfigData
            Case ConfigurationType.GroupDefinition
                Return m_listDeviceGroupDefinition
            Case Else
                Return Nothing
        End Select
    End Function

End Class
