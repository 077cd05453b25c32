Imports DalnoMex

''' <summary>
''' Reads table command 1: a 16-bit communication version and then a 32-bit software version, which
''' the properties below split into bytes.
''' </summary>
Public Class Version
    Inherits SolnoLio.cEmptyTable
    Private m_intCommunicationVersion As UInt16
    Private m_intControllerSoftwareVersion As UInt32
    Private m_enumControlType As DalnoMex.ControllerType
    Private _m_enumControllerType As DalnoMex.ControllerType

    ''' <summary>
    '''  Initializes a new instance of the <see cref="Version" /> class.
    ''' </summary>
    ''' <param name="ControlType">Type of the control.</param>
    ''' <param name="objCommunication">The object communication.</param>
    ''' <param name="IsBigEndian">if set to <c>true</c> [is big endian].</param>
    Public Sub New(ControlType As DalnoMex.ControllerType, objCommunication As Object, IsBigEndian As Boolean)
        m_enumControlType = ControlType
        ' The initiator is created only when none exists yet; the communication object is assigned
        ' either way.
        If m_objTableInitSet Is Nothing Then
            m_objTableInitSet = New TablesPreferencesInitiator
        End If
        m_objTableInitSet.CommunicationMessageAssembly = objCommunication
        SetCommandLayout()
        Me.IsBigEndian = IsBigEndian
    End Sub

    ''' <summary>
    ''' Stores the type and sets m_enumControlType, the command ID, the table version and the data
    ''' size as the three-argument constructor does.
    ''' </summary>
    Public Sub New(m_enumControllerType As ControllerType)
        Me._m_enumControllerType = m_enumControllerType
        m_enumControlType = m_enumControllerType
        SetCommandLayout()
    End Sub

    ''' <summary>
    ''' The command ID, the table version and the data size of m_enumControlType's version table.
    ''' </summary>
    Private Sub SetCommandLayout()
        m_intTableCommandID = 1
        m_enumTableVersion = TableVersion.Version_2
        If Utilities.IsACFamily(m_enumControlType) Then m_enumTableVersion = TableVersion.Version_1
        m_intTotalTableDataSize = 6
        ' SYTANIX_ICOMFORT reads two bytes more than the default of 6 and uses table Version_3.
        If m_enumControlType = DalnoMex.ControllerType.SYTANIX_ICOMFORT Then
            m_enumTableVersion = TableVersion.Version_3
            m_intTotalTableDataSize = 8
        End If
        ' This Select runs last, so AC2000PG and AC2000HP end on Version_1 whatever the checks
        ' above set.
        Select Case m_enumControlType
            Case DalnoMex.ControllerType.AC2000PG, DalnoMex.ControllerType.AC2000HP
                m_enumTableVersion = TableVersion.Version_1
            Case Else
        End Select
    End Sub
#Region "Property"
    Public ReadOnly Property MemoryVersion As Byte
        Get
            Dim UnsignToSign As Byte = 0
            UnsignToSign = CType(m_intCommunicationVersion And &HFF, Byte)
            Return UnsignToSign
        End Get
    End Property
    ''' <summary>
    ''' Gets the type of the controller, by the ReadDataAndControlType() method
    ''' </summary>
    ''' <value>
    ''' The type of the controller.
    ''' </value>
    Public ReadOnly Property ControllerType As Byte
        Get
            Dim UnsignToSign As Byte = 0
            ' Bits 8 to 14, with the top bit masked off. For &H8305 this gives 3, and
            ' MemoryVersion gives 5.
            UnsignToSign = CType((m_intCommunicationVersion >> 8) And &H7F, Byte)
            Return UnsignToSign
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the ver soft major.
    ''' </summary>
    ''' <value>
    ''' The ver soft major.
    ''' </value>
    Public Property VerSoftMajor As Byte
        Get
            Dim UnsignToSign As Byte = 0
            ' Bits 16 to 23; the top byte is dropped. For &H00020A03, major is 2, minor 10 and
            ' revision 3.
            UnsignToSign = CType((m_intControllerSoftwareVersion >> 16) And &HFF, Byte)
            Return UnsignToSign
        End Get
        Set(ByVal value As Byte)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the ver soft minor.
    ''' </summary>
    ''' <value>
    ''' The ver soft minor.
    ''' </value>
    Public ReadOnly Property VerSoftMinor As Byte
        Get
            Dim UnsignToSign As Byte = 0
            UnsignToSign = CType((m_intControllerSoftwareVersion >> 8) And &HFF, Byte)
            Return UnsignToSign
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the ver soft revision.
    ''' </summary>
    ''' <value>
    ''' The ver soft revision.
    ''' </value>
    Public ReadOnly Property VerSoftRevision As Byte
        Get
            Dim UnsignToSign As Byte = 0
            UnsignToSign = CType(m_intControllerSoftwareVersion And &HFF, Byte)
            Return UnsignToSign
        End Get
    End Property
    Public Property TableVersion As TableVersion
        Get
            Return m_enumTableVersion
        End Get
        Set(value As DalnoMex.TableVersion)
            m_enumTableVersion = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Reads the control information.
    ''' </summary>
    ''' <param name="Primery">The primery.</param>
    ''' <param name="offset"></param>
    Public Function ReadDataAndControlType(Primery As Byte, offset As Int16) As Boolean
        Dim is_success As Boolean = False

        m_intControllerID = Primery

        ' ReDim takes an upper bound, so the buffer holds size + 1 bytes; CopyData starts at index
        ' 1.
        ReDim conv_buf(m_intTotalTableDataSize)

        is_success = ReadData(conv_buf, Primery, m_intTableCommandID, m_intTotalTableDataSize, offset, m_enumTableVersion)

        Return is_success
    End Function
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim ptr As Integer = 1

        ElementConverter(conv_buf, m_intCommunicationVersion, data_direction, ptr, IsBigEndian)

        If m_enumControlType = DalnoMex.ControllerType.SYTANIX_ICOMFORT Then
            Dim VerSoftWindow = 0
            ' The value read here is not kept; the call is there so the software version that
            ' follows is taken from after this field.
            ElementConverterB(VerSoftWindow, ptr)
        End If
        ElementConverter(conv_buf, m_intControllerSoftwareVersion, data_direction, ptr, IsBigEndian)
    End Sub

End Class
