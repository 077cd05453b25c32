' Keeps per-farm collect settings in two parallel lists: FarmsNames holds each farm name once, and
' FarmsCollectSetting holds that farm's FarmCollectDefinition at the same index. Every lookup
' finds the name's index and then works on the definition at that index. Farms enter only through
' AddFarm, which appends to both lists together. House-level calls pass through to the matching
' definition and do nothing for unknown farm names. Copy rebuilds both lists from another
' instance, and ToXElement and FromXElement move the whole object through XmlSerializer.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.IO
Imports System.Xml.Serialization

Public Class CollectSetting
    ''' <summary>
    ''' Scratch index that several lookups overwrite; its value means nothing between calls.
    ''' </summary>
    Private m_intIndex As Integer
    Private m_objFarmsCollectSetting As FarmCollectDefinition
    ''' <summary>
    ''' Public so XmlSerializer writes and reads it. Position i here names the definition at
    ''' position i of FarmsCollectSetting, so the two lists must only change together.
    ''' </summary>
    Public FarmsNames As List(Of String)
    Public FarmsCollectSetting As List(Of FarmCollectDefinition)
#Region "Init"
    Public Sub New()
        Initialize()
    End Sub
    ''' <summary>
    ''' Called by the constructor and by Copy, so Copy first discards everything this instance held.
    ''' </summary>
    Private Sub Initialize()
        DisposeObject(FarmsNames)
        DisposeObject(FarmsCollectSetting)
        FarmsNames = New List(Of String)
        FarmsCollectSetting = New List(Of FarmCollectDefinition)
    End Sub
#End Region 'Init

#Region "Copy"
    Public Sub Copy(Src As CollectSetting)
        Initialize()
        Dim intCnt As Integer
        For intCnt = 0 To Src.FarmsCollectSetting.Count - 1
            ' Entries with an empty farm name are skipped. For a name that repeats in Src, AddFarm
            ' ignores the repeat, so that entry's preferences are copied over the first entry's
            ' and its houses are appended to it.
            If Src.FarmsCollectSetting(intCnt).FarmName <> String.Empty Then
                AddFarm(Src.FarmsCollectSetting(intCnt).FarmName)
                FarmsCollectSetting(FarmsNames.IndexOf(Src.FarmsCollectSetting(intCnt).FarmName)).CollectPreferences.copy_exist_set(Src.FarmsCollectSetting(intCnt).CollectPreferences)
                FarmsCollectSetting(FarmsNames.IndexOf(Src.FarmsCollectSetting(intCnt).FarmName)).HousesToCollect.AddRange(Src.FarmsCollectSetting(intCnt).HousesToCollect)
            End If
        Next intCnt
    End Sub
#End Region 'Copy

#Region "Add Farm"
    Public Sub AddFarm(FarmName As String)
        ' An empty or already-known name returns early, which keeps names unique and the two lists
        ' the same length.
        If FarmName = String.Empty Then Return
        If FarmsNames.Contains(FarmName) Then Return
        FarmsNames.Add(FarmName)
        FarmsCollectSetting.Add(New FarmCollectDefinition(FarmName))
    End Sub
#End Region 'Add Farm

#Region "Add Farm"
    ''' <summary>
    ''' Creates the farm if needed, overwrites its preferences with the given ones, then adds one
    ''' house with its selected tables; an empty name changes nothing.
    ''' </summary>
    Public Sub AddFarm(FarmName As String, FarmCollectPreferences As CollectPreferences, HouseNumber As Integer,
                       TablesList As List(Of String))
        If FarmName = String.Empty Then Return
        AddFarm(FarmName)
        FarmsCollectSetting(FarmsNames.IndexOf(FarmName)).CollectPreferences.Copy(FarmCollectPreferences)
        AddHouseCollectDefinition(FarmName, HouseNumber, TablesList)
    End Sub
#End Region 'Add Farm

#Region "Add House Definition"
    Private Sub AddHouseCollectDefinition(FarmName As String, HouseNumber As Integer, SelectedTable As List(Of String))
        Dim intHouseIndex As Integer
        If FarmsNames.Contains(FarmName) = False Then Exit Sub
        intHouseIndex = FarmsNames.IndexOf(FarmName)
        ' Sets the definition's FarmName to the key it was found under.
        FarmsCollectSetting(intHouseIndex).FarmName = FarmName
        FarmsCollectSetting(intHouseIndex).AddHouse(HouseNumber, SelectedTable)
    End Sub
#End Region 'Add House Definition

    ''' <summary>
    ''' With the default -1, houses are tried in list order and the first non-empty table list wins.
    ''' For example, house 1 with no tables and house 2 with A and B gives A and B. If no house has
    ''' tables, the last house's result is returned. An unknown farm or a farm with no houses gives
    ''' an empty list.
    ''' </summary>
    Public Function GetHouseTablesMarkedForCollect(FarmName As String, Optional SelectedHouseNumber As Integer = -1) As List(Of String)
        GetHouseTablesMarkedForCollect = New List(Of String)
        Dim intFarmIndex As Integer

        If FarmsNames.Contains(FarmName) Then
            intFarmIndex = FarmsNames.IndexOf(FarmName)
            If SelectedHouseNumber = -1 Then
                For intCnt As Integer = 0 To FarmsCollectSetting(intFarmIndex).HousesToCollect.Count - 1
                    Dim intHouseNumber As Integer = FarmsCollectSetting(intFarmIndex).HousesToCollect(intCnt).HouseNumber
                    GetHouseTablesMarkedForCollect = FarmsCollectSetting(intFarmIndex).GetSelectedTablesForCollect(intHouseNumber)
                    If GetHouseTablesMarkedForCollect IsNot Nothing AndAlso GetHouseTablesMarkedForCollect.Count > 0 Then Return GetHouseTablesMarkedForCollect
                Next intCnt
            Else
                GetHouseTablesMarkedForCollect = FarmsCollectSetting(intFarmIndex).GetSelectedTablesForCollect(SelectedHouseNumber)
            End If
        End If
        Return GetHouseTablesMarkedForCollect
    End Function

    Public Function GetHousesMarkedForCollect(FarmName As String) As List(Of Integer)
        GetHousesMarkedForCollect = New List(Of Integer)
        ' Any exception is logged at Info level instead of being thrown, and the caller gets the
        ' empty list set above.
        Try
            If FarmsNames.Contains(FarmName) Then
                m_intIndex = FarmsNames.IndexOf(FarmName)
                GetHousesMarkedForCollect = FarmsCollectSetting(m_intIndex).GetHousesIDsSelectedForCollect
            End If
        Catch ex As Exception
            WriteErrorToFile("CollectSetting", "GetHousesMarkedForCollect", ErrorLevelEnum.Info, 0,
                             "While tried to check house marked for collect in the site: " & FarmName & vbNewLine & ex.ToString, 0, False, "", False)
        End Try
    End Function

    'Check whether any table in this site is selected for collect or not
    Public Function IsCollectEnabled(FarmName As String) As Boolean
        ' An unknown farm counts as not enabled.
        If FarmsNames.Contains(FarmName) Then
            m_intIndex = FarmsNames.IndexOf(FarmName)
            Return FarmsCollectSetting(m_intIndex).IsAnyTableSelectedForCollectInFarm
        End If
        Return False
    End Function

#Region "To_FromXElement"
    Public Function ToXElement() As XElement
        Using objStream As New MemoryStream()
            ' StreamWriter defaults to UTF-8, which matches the decoding below.
            Using objTextWriter As TextWriter = New StreamWriter(objStream)
                Dim objSerializer As XmlSerializer = New XmlSerializer(Me.GetType)
                objSerializer.Serialize(objTextWriter, Me)
                'Remove the declaration of the name space:
                Dim strXml As String = System.Text.Encoding.UTF8.GetString(objStream.ToArray())
                ' The serializer puts the xsi and xsd declarations on the root element. This
                ' exact-text replace strips them only when their order and spacing match this
                ' string.
                strXml = strXml.Replace(" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""", "")
                Return XElement.Parse(strXml)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Doesn't read or change this instance; it builds a new T from the element, so T must match
    ''' the element's root, e.g. FromXElement(Of CollectSetting)(x).
    ''' </summary>
    Public Function FromXElement(Of T)(xElement As XElement) As T
        Dim objSerializer As XmlSerializer = New XmlSerializer(GetType(T))
        Return CType(objSerializer.Deserialize(xElement.CreateReader()), T)
    End Function
#End Region

    Public Function IsTableSelectedForCollectInHouse(FarmName As String, HouseNumber As Integer, TableNAme As String) As Boolean
        Dim intIndex As Integer = FarmsNames.IndexOf(FarmName)
        ' IndexOf gives -1 for an unknown farm, so such farms have no selected tables.
        If intIndex < 0 Then Return False
        Return FarmsCollectSetting(intIndex).IsTableSelectedForCollectInHouse(HouseNumber, TableNAme)
    End Function

    Public Function FarmCollectPreferences(FarmName As String) As CollectPreferences
        Dim intIndex As Integer = FarmsNames.IndexOf(FarmName)
        If intIndex >= 0 Then FarmCollectPreferences.Copy(FarmsCollectSetting(intIndex).CollectPreferences)
    End Function

    ''' <summary>
    ''' Unlike the four-argument AddFarm, this never creates the farm; a house for an unknown farm
    ''' is dropped.
    ''' </summary>
    Public Sub AddHouse(FarmName As String, HouseNumber As Integer, SelectedTables As List(Of String))
        Dim intIndex As Integer = FarmsNames.IndexOf(FarmName)
        If intIndex >= 0 Then
            FarmsCollectSetting(intIndex).FarmName = FarmName
            FarmsCollectSetting(intIndex).AddHouse(HouseNumber, SelectedTables)
        End If
    End Sub

    Public Sub RemoveHouse(FarmName As String, HouseNumber As Integer)
        Dim intIndex As Integer = FarmsNames.IndexOf(FarmName)
        If intIndex >= 0 Then FarmsCollectSetting(intIndex).RemoveHouse(HouseNumber)
    End Sub

    Public Sub ClearHouseSelectedTables(FarmName As String, HouseNumber As Integer)
        Dim intIndex As Integer = FarmsNames.IndexOf(FarmName)
        If intIndex >= 0 Then FarmsCollectSetting(intIndex).ClearHouseSelectedTables(HouseNumber)
    End Sub

    Public Sub ClearAllHousesSelected(FarmName As String)
        Dim intIndex As Integer = FarmsNames.IndexOf(FarmName)
        If intIndex >= 0 Then FarmsCollectSetting(intIndex).ClearAllHousesSelected()
    End Sub

    Public Sub UpdateFarmCollectPreferences(FarmName As String, src As CollectPreferences)
        If FarmsNames.Contains(FarmName) Then
            m_intIndex = FarmsNames.IndexOf(FarmName)
            FarmsCollectSetting(m_intIndex).CollectPreferences.Copy(src)
        End If
    End Sub

    ''' <summary>
    ''' Passes the houses found on the site to the farm's definition; unknown farms are ignored.
    ''' </summary>
    Public Sub UpdateHousesList(FarmName As String, SiteFoundHouses As List(Of Integer))
        If FarmsNames.Contains(FarmName) Then
            m_intIndex = FarmsNames.IndexOf(FarmName)
            FarmsCollectSetting(m_intIndex).UpdateHousesList(SiteFoundHouses)
        End If
    End Sub

End Class
