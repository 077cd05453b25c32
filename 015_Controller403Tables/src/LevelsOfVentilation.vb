' Extends the base levels-of-ventilation table with by-weight level control and converts 30
' ventilation levels between the table buffer and a list of level records. On initialization it
' flags by-weight mode, adds a note to the capacity help text, and picks up a by-weight min/max
' setpoint object from the related objects. CopyData reads five fields per level from buffer
' position 17 onward. When the setpoint object exists, its cycle time and on/off seconds override
' the buffer values.
Imports DalnoMex

Public Class LevelsOfVentilation
    Inherits Ralsator.LevelsOfVentilation
    Protected m_objMinMaxByWeightSetPoint As Sys_ByWeightMinMaxLevel

    Public Sub New()
        m_intTableCommandID = 153
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Only CM_ByWeight sets the flag and appends the minimum-capacity note. Other
        ' level-control modes leave both untouched.
        If m_enumLevelControl = modConsts.LevelControl.CM_ByWeight Then
            m_boolByWeightLevelControl = True
            m_structVentPanelProperties.CapacityHelperString += Language("PP_MinCapacityNote")
        End If
        ' Objects are matched by their exact runtime type name, so a subclass of
        ' Sys_ByWeightMinMaxLevel is not picked up. If several objects match, the last one wins.
        For i = 0 To _RelatedObjects.Count - 1
            Dim objectType As String = _RelatedObjects(i).GetType().Name
            Select Case objectType
                Case "Sys_ByWeightMinMaxLevel"
                    m_objMinMaxByWeightSetPoint = CType(_RelatedObjects(i), Sys_ByWeightMinMaxLevel)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim level As Integer
        Dim tunnel_level As Integer
        Dim table_index As Integer = 17
        Dim LevelDiffTemp As Single

        m_intFirstTunnelLevel = m_objSysVentilationLevels.FirstTunnelLevel
        m_intCycleTime = m_objSysVentilationLevels.CycleTimeSec

        'House Area
        m_sngHouseDimention = m_objHouseDimensions.GetArea

        ' In the FROM_ELEMENT_TO_BUFFER direction each level gets a fresh record that is appended
        ' to the list, so the list should start empty. In the other direction the list must
        ' already hold all 30 records.
        For level = 1 To 30  'MAX_LEVELS
            tunnel_level = 0
            If data_direction = DataDirection.FROM_ELEMENT_TO_BUFFER Then
                m_structLevelCompleteInfo = New LevelData_Struct(m_intNOFExistExhs + m_intNOFExistTunnels)
            Else
                m_structLevelCompleteInfo = m_objListAllLevelsData.Item(level - 1)
                LevelDiffTemp = DiffToTransmit(m_structLevelCompleteInfo.LevelDiffTemperature)
            End If


            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelOnSeconds, data_direction, table_index)             'LevelOnSeconds       
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelOffSeconds, data_direction, table_index)            'LevelOffSeconds
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelTunnelTotalMode, data_direction, table_index)      'LevelTunnelTotalMode
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelExhaustTotalMode, data_direction, table_index)     'LevelExhaustTotalMode
            ' A local copy carries the difference temperature because it is converted through
            ' DiffToTransmit before writing and through DiffToView after reading.
            ElementConverterA(conv_buf, LevelDiffTemp, data_direction, table_index)                                       'LevelDiffTemperature

            ' These overrides run after conversion, so they replace the on/off seconds just read
            ' for every level.
            If m_objMinMaxByWeightSetPoint IsNot Nothing Then
                m_intCycleTime = m_objMinMaxByWeightSetPoint.CycleTime
                m_structLevelCompleteInfo.LevelOnSeconds = m_objMinMaxByWeightSetPoint.OnTime
                m_structLevelCompleteInfo.LevelOffSeconds = m_objMinMaxByWeightSetPoint.OffTime
            End If
            If data_direction = DataDirection.FROM_ELEMENT_TO_BUFFER Then
                m_structLevelCompleteInfo.LevelDiffTemperature = DiffToView(LevelDiffTemp)                                'LevelDiffTemperature
                ' With FirstTunnelLevel = 20, levels 20 to 30 are tunnel levels. A value of 0
                ' marks no level as tunnel.
                m_structLevelCompleteInfo.IsTunnelLevel = IIf(m_intFirstTunnelLevel > 0 And level >= m_intFirstTunnelLevel, True, False)
                SetLevelDevicesData(m_structLevelCompleteInfo, True)
                m_objListAllLevelsData.Add(m_structLevelCompleteInfo)
            End If

        Next

    End Sub
End Class
