' Describes one controller by ID, name, type (as enum and as text), memory version and a
' three-part version number, and decides whether two such descriptions match. Values come from the
' constructors or are filled from another ControllerInfo or an XML element through copy_exist_set,
' which copies only fields that Utilities.has_valid_value accepts. IsEqual takes a
' ControllerInfoCheckLevel to choose which fields must agree, using the private CheckID and
' CheckMajorAndMinor helpers.
Imports TeldaRo
Imports System.Xml.Linq
Public Structure ControllerInfo
    Public ControllerID As Integer
    Public ControllerName As String
    Public strControllerType As String
    Public ControllerMemoryVersion As Integer
    Public ControllerVersionMajor As Integer
    Public ControllerVersionMinor As Integer
    Public ControllerVersionRevision As Integer
    Public MainScreenIndex As Byte
    Public ClassName As String
    Public ControllerType As ControllerType

    Public Sub New(ByVal _ControllerInfo As ControllerInfo)
        Me.ControllerName = ""
        Me.strControllerType = _ControllerInfo.strControllerType
        Me.MainScreenIndex = 1
        ' Parses the enum from the source's type text, not its enum field, so text naming no
        ' ControllerType member makes Enum.Parse throw ArgumentException; ID, memory version and
        ' ClassName are not taken from the source and stay at their defaults.
        Me.ControllerType = System.Enum.Parse(Me.ControllerType.GetType, _ControllerInfo.strControllerType)
        Me.ControllerVersionMajor = _ControllerInfo.ControllerVersionMajor
        Me.ControllerVersionMinor = _ControllerInfo.ControllerVersionMinor
        Me.ControllerVersionRevision = _ControllerInfo.ControllerVersionRevision
    End Sub

    Public Sub New(ByVal _ControllerType As ControllerType,
                   ByVal _ControllerVersionMajor As Short,
                   ByVal _ControllerVersionMinor As Short,
                   ByVal _ControllerVersionRevision As Short)

        Me.ControllerName = ""
        Me.MainScreenIndex = 1
        Me.ControllerType = _ControllerType
        Me.strControllerType = _ControllerType.ToString
        ' Short arguments widen to the Integer fields without loss; ControllerID and
        ' ControllerMemoryVersion are left at 0 by this overload.
        Me.ControllerVersionMajor = _ControllerVersionMajor
        Me.ControllerVersionMinor = _ControllerVersionMinor
        Me.ControllerVersionRevision = _ControllerVersionRevision

    End Sub

    ''' <summary>
    ''' This overload sets both strControllerType and the ControllerType field from the given type.
    ''' </summary>
    Public Sub New(ByVal ControllerType As ControllerType, ByVal ControlelrMajor As Integer,
                   ByVal ControlelrMinor As Integer, ByVal ControlelrRevision As Integer,
                   ByVal MainScreenIndex As Byte, ByVal MemoryVersion As Integer)
        ' Unlike the other constructors, this one leaves ControllerName as Nothing rather than an
        ' empty string, and it is the only one that sets ControllerMemoryVersion.
        Me.strControllerType = ControllerType.ToString
        Me.ControllerType = ControllerType
        Me.MainScreenIndex = MainScreenIndex

        Me.ControllerVersionMajor = ControlelrMajor
        Me.ControllerVersionMinor = ControlelrMinor
        Me.ControllerVersionRevision = ControlelrRevision
        Me.ControllerMemoryVersion = MemoryVersion
    End Sub


    ''' <summary>
    ''' Resets only the name, type text and screen index; the version numbers, ID and enum field
    ''' keep their values, and because the type text becomes "NONE" rather than empty, IsNothing
    ''' returns False afterwards.
    ''' </summary>
    Public Sub initialize()
        Me.ControllerName = ""
        Me.strControllerType = "NONE"
        Me.MainScreenIndex = 1

    End Sub
    Public Function IsNothing() As Boolean
        ' All three conditions are evaluated with And and must hold; a type text that is Nothing
        ' compares equal to "" in Visual Basic, so an unset text counts as empty.
        If _
           (Me.strControllerType = "" And Me.ControllerType = DalnoMex.ControllerType.NONE _
           And Me.ControllerVersionMajor = 0) Then

            Return True
        Else
            Return False
        End If

    End Function
    Public Sub copy_exist_set(ByVal exist_set As ControllerInfo)
        ' Each field is copied only when Utilities.has_valid_value accepts it, given the value,
        ' Nothing and a per-field reference value (0, "", or 1 for MainScreenIndex); rejected
        ' fields keep this instance's value. The ControllerType enum is never copied, so
        ' afterwards it may disagree with strControllerType.
        If (Utilities.has_valid_value(exist_set.ControllerID, Nothing, 0)) Then
            Me.ControllerID = exist_set.ControllerID
        End If
        If (Utilities.has_valid_value(exist_set.ControllerName, Nothing, "")) Then
            Me.ControllerName = exist_set.ControllerName
        End If
        If (Utilities.has_valid_value(exist_set.strControllerType, Nothing, "")) Then
            Me.strControllerType = exist_set.strControllerType
        End If
        If (Utilities.has_valid_value(exist_set.ControllerMemoryVersion, Nothing, 0)) Then
            Me.ControllerMemoryVersion = exist_set.ControllerMemoryVersion
        End If
        If (Utilities.has_valid_value(exist_set.ControllerVersionMajor, Nothing, 0)) Then
            Me.ControllerVersionMajor = exist_set.ControllerVersionMajor
        End If
        If (Utilities.has_valid_value(exist_set.ControllerVersionMinor, Nothing, 0)) Then
            Me.ControllerVersionMinor = exist_set.ControllerVersionMinor
        End If
        If (Utilities.has_valid_value(exist_set.ControllerVersionRevision, Nothing, 0)) Then
            Me.ControllerVersionRevision = exist_set.ControllerVersionRevision
        End If
        If (Utilities.has_valid_value(exist_set.MainScreenIndex, Nothing, 1)) Then
            Me.MainScreenIndex = exist_set.MainScreenIndex
        End If
        If (Utilities.has_valid_value(exist_set.ClassName, Nothing, "")) Then
            Me.ClassName = exist_set.ClassName
        End If
    End Sub
    Public Sub copy_exist_set(ByVal exist_set As XElement)
        ' Resets name, type text and screen index first, so those three come from the XML or fall
        ' back to their reset values rather than to earlier contents.
        Me.initialize()

        Try

            ' Element returns Nothing for a missing child and reading Value on it throws; the
            ' empty Catch then stops processing, so fields before the missing element keep the
            ' loaded values and later ones keep their previous values. Text is converted to
            ' Integer or Byte implicitly, and non-numeric text is swallowed the same way.
            ' ClassName and the enum are not read.
            If (Utilities.has_valid_value(exist_set.Element("ControllerID").Value, Nothing, 0)) Then
                Me.ControllerID = exist_set.Element("ControllerID").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("ControllerName").Value, Nothing, "")) Then
                Me.ControllerName = exist_set.Element("ControllerName").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("strControllerType").Value, Nothing, "")) Then
                Me.strControllerType = exist_set.Element("strControllerType").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("ControllerMemoryVersion").Value, Nothing, 0)) Then
                Me.ControllerMemoryVersion = exist_set.Element("ControllerMemoryVersion").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("ControllerVersionMajor").Value, Nothing, 0)) Then
                Me.ControllerVersionMajor = exist_set.Element("ControllerVersionMajor").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("ControllerVersionMinor").Value, Nothing, 0)) Then
                Me.ControllerVersionMinor = exist_set.Element("ControllerVersionMinor").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("ControllerVersionRevision").Value, Nothing, 0)) Then
                Me.ControllerVersionRevision = exist_set.Element("ControllerVersionRevision").Value
            End If
            If (Utilities.has_valid_value(exist_set.Element("MainScreenIndex").Value, Nothing, 1)) Then
                Me.MainScreenIndex = exist_set.Element("MainScreenIndex").Value
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function IsEqual(ByVal HouseData As ControllerInfo,
                            Optional ByVal LevelOfCheck As ControllerInfoCheckLevel = ControllerInfoCheckLevel.CheckAll) As Boolean
        ' Rejects a type-text mismatch up front for every level except CheckIDOnly,
        ' CheckProcessTypeDiffOnly and CheckMajorAndMinor, which may compare controllers whose
        ' type text differs.
        If (Me.strControllerType <> HouseData.strControllerType AndAlso
            LevelOfCheck <> ControllerInfoCheckLevel.CheckIDOnly AndAlso
            LevelOfCheck <> ControllerInfoCheckLevel.CheckProcessTypeDiffOnly AndAlso
            Not (LevelOfCheck = ControllerInfoCheckLevel.CheckMajorAndMinor)) Then
            Return False
        Else
            ' Levels that pass their case, and any level with no case here, fall through to the
            ' final Return True.
            Select Case LevelOfCheck
                Case ControllerInfoCheckLevel.CheckTypeOnly
                    If (Me.strControllerType <> HouseData.strControllerType) Then
                        Return False
                    End If
                Case ControllerInfoCheckLevel.CheckIDOnly
                    Return Me.CheckID(HouseData.ControllerID)
                Case ControllerInfoCheckLevel.CheckAll
                    ' CheckAll requires the same ID, a major/minor match by CheckMajorAndMinor
                    ' including its cross-major pairs, and then an identical revision.
                    If (Me.CheckMajorAndMinorAndID(HouseData) = False) Then
                        Return False
                    End If
                    If (Me.ControllerVersionRevision <> HouseData.ControllerVersionRevision) Then
                        Return False
                    End If
                Case ControllerInfoCheckLevel.CheckMajorOnly
                    If (Me.ControllerVersionMajor <> HouseData.ControllerVersionMajor) Then
                        Return False
                    End If
                Case ControllerInfoCheckLevel.CheckMajorAndMinor
                    Return Me.CheckMajorAndMinor(HouseData)

                Case ControllerInfoCheckLevel.CheckMajorAndID
                    If (Me.CheckID(HouseData.ControllerID) = False) Then
                        Return False
                    End If
                    If (Me.ControllerVersionMajor <> HouseData.ControllerVersionMajor) Then
                        Return False
                    End If
                Case ControllerInfoCheckLevel.CheckMajorAndMinorAndID
                    If (Me.CheckID(HouseData.ControllerID) = False) Then
                        Return False
                    End If
                    If (Me.CheckMajorAndMinor(HouseData) = False) Then
                        Return False
                    End If
                Case ControllerInfoCheckLevel.CheckProcessTypeDiffOnly
                    Dim PanelTypeChecked As Boolean = False
                    Dim HouseTypeChecked As Boolean = False
                    ' At least one side must be accepted by Utilities.IsPLatinumFamily; minor and
                    ' revision must then be equal, and equal majors succeed at once.
                    If (Utilities.IsPLatinumFamily((Me.ControllerType)) = False And Utilities.IsPLatinumFamily((HouseData.ControllerType)) = False) Then
                        Return False
                    End If
                    If (Me.ControllerVersionMinor <> HouseData.ControllerVersionMinor) Then
                        Return False
                    End If
                    If (Me.ControllerVersionRevision <> HouseData.ControllerVersionRevision) Then
                        Return False
                    End If
                    If (Me.ControllerVersionMajor = HouseData.ControllerVersionMajor) Then
                        Return True
                    End If

                    ' With different majors the check passes only when one side is 4 and the other
                    ' 3: majors 4 and 3 set both flags and return True, while 4 and 5 set only the
                    ' first and return False.
                    If (Me.ControllerVersionMajor = 4 Or HouseData.ControllerVersionMajor = 4) Then
                        PanelTypeChecked = True
                    End If

                    If (Me.ControllerVersionMajor = 3 Or HouseData.ControllerVersionMajor = 3) Then
                        HouseTypeChecked = True
                    End If
                    If (PanelTypeChecked = True And HouseTypeChecked = True) Then
                        Return True
                    Else
                        Return False
                    End If


            End Select

            Return True
        End If
    End Function
    Private Function CheckID(ByVal ControllerID As Integer) As Boolean
        If (Me.ControllerID <> ControllerID) Then
            Return False
        End If
        Return True
    End Function
    Private Function CheckMajorAndMinor(ByVal HouseData As ControllerInfo) As Boolean
        ' Equal major and minor match; otherwise majors 5 and 6, or 6 and 7, in either order match
        ' whatever their minors. For example 6.2 against 5.9 is True, 6.1 against 6.2 is False,
        ' and 5 against 7 is False.
        If (Me.ControllerVersionMajor = HouseData.ControllerVersionMajor AndAlso Me.ControllerVersionMinor = HouseData.ControllerVersionMinor) Then
            Return True
        ElseIf (Me.ControllerVersionMajor = 6 And HouseData.ControllerVersionMajor = 5) Then
            Return True
        ElseIf (Me.ControllerVersionMajor = 5 And HouseData.ControllerVersionMajor = 6) Then
            Return True
        ElseIf (Me.ControllerVersionMajor = 6 And HouseData.ControllerVersionMajor = 7) Then
            Return True
        ElseIf (Me.ControllerVersionMajor = 7 And HouseData.ControllerVersionMajor = 6) Then
            Return True
        Else
            Return False
        End If

    End Function
    Private Function CheckMajorAndMinorAndID(ByVal HouseData As ControllerInfo) As Boolean
        ' Compares IDs before versions, so an ID mismatch returns False without consulting
        ' CheckMajorAndMinor.
        If (Me.ControllerID <> HouseData.ControllerID) Then
            Return False
        ElseIf (Me.CheckMajorAndMinor(HouseData) = False) Then
            Return False
        Else
            Return True
        End If
    End Function
End Structure
