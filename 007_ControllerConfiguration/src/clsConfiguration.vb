Imports System.IO
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Base of the three controller configurations (cards map, program, IO map). Each one is kept in
''' its own XML file per signature, under the configuration folder of the farm:
''' ConfigFolder\FarmName\Prefix + Signature + CONFIG_FILE_NAME_SUFFIX + ".xml". A configuration
''' whose file for the current signature is missing or unreadable reads SignatureChanged = True.
''' </summary>
Friend MustInherit Class clsConfiguration

    Protected Const CONFIG_FILE_NAME_SUFFIX As String = "_Config"

    Protected m_objConfigFolder As DirectoryInfo
    Protected m_strFarmName As String
    Protected m_objHouseInfo As ControllerInfo
    Protected m_strConfigFileNamePrefix As String = ""
    Protected m_strConfigFileName As String = ""
    Protected Friend m_objConfig As Object
    Private m_strSignature As String
    Private m_boolSignatureChanged As Boolean = True

    Public Sub New(ByVal ConfigFolder As String, ByVal FarmName As String, ByVal HouseInfo As ControllerInfo, ByVal Signature As String)
        m_objConfigFolder = New DirectoryInfo(Path.Combine(ConfigFolder, FarmName))
        m_strFarmName = FarmName
        m_objHouseInfo = HouseInfo
        m_strSignature = Signature
    End Sub

    ''' <summary>
    ''' The signature the configuration is saved under. The manager sets the new one before
    ''' UpdateConfiguration, which saves to the file of that signature.
    ''' </summary>
    Public Property Signature As String
        Get
            Return m_strSignature
        End Get
        Set(ByVal value As String)
            m_strSignature = value
        End Set
    End Property

    ''' <summary>
    ''' True when no configuration was saved under the current signature.
    ''' </summary>
    Public ReadOnly Property SignatureChanged As Boolean
        Get
            Return m_boolSignatureChanged
        End Get
    End Property

    Private ReadOnly Property ConfigFilePath As String
        Get
            Return Path.Combine(m_objConfigFolder.FullName, m_strConfigFileName)
        End Get
    End Property

    ''' <summary>
    ''' Fills m_objConfig from the file of the current signature; m_objConfig must already hold an
    ''' object of the configuration's type.
    ''' </summary>
    Protected Sub Load()
        Dim objLoaded As Object = m_objConfig

        If File.Exists(ConfigFilePath & ".xml") AndAlso DeserializeXMLFileToObject(m_objConfig.GetType, objLoaded, ConfigFilePath) Then
            m_objConfig = objLoaded
            m_boolSignatureChanged = False
        Else
            m_boolSignatureChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Writes m_objConfig to the file of the current signature.
    ''' </summary>
    Protected Sub Save()
        Try
            If Not m_objConfigFolder.Exists Then m_objConfigFolder.Create()
        Catch ex As Exception
            WriteErrorToFile("clsConfiguration", "Save", m_objHouseInfo.ControllerID, 0, ex.ToString)
            Return
        End Try
        SerializeObjectToXMLFile(m_objConfig.GetType, m_objConfig, ConfigFilePath)
        m_boolSignatureChanged = False
    End Sub

    ''' <summary>
    ''' Builds the derived data of the loaded or updated configuration.
    ''' </summary>
    Friend MustOverride Sub ParseConfigData()

    ''' <summary>
    ''' Takes a new configuration read from the controller and saves it under the signature.
    ''' </summary>
    Public MustOverride Sub UpdateConfiguration(ByVal NewConfiguration As Object)

End Class
