Imports DalnoMex

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

    Dim m_objProgramConfigData As cProgramConfigData
    Private m_objMain_Screen As Object
    Dim m_listObjDataBlocksAttribute As List(Of CommunicationBlockAttribute)
    Dim m_intCurrentMainScreenBlockIndex As Byte
    Dim m_arrayByteMainScreenData() As Byte

    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
    End Sub

    ''' <summary>
    ''' True when a signature handed to the configurator differs from the saved configuration's
    ''' (cController.CheckControllerSignatureAfterTransmitTable then reloads the configuration).
    ''' </summary>
    Public ReadOnly Property ControllerSignatureChanged As Boolean
        Get
            Return m_objConfigurator.SignatureHasChanged()
        End Get
    End Property

    Public Overrides Sub InitMainScreenTableData()
        m_objMain_Screen.InitializeTable(m_objTablesConfigurator)
        ' When the size cannot be read, the block list, block index and buffer keep their previous
        ' contents.
        If GetCommandSize(m_objMain_Screen) Then
            m_listObjDataBlocksAttribute.Clear()
            m_listObjDataBlocksAttribute.AddRange(m_objCommincationMessageAssembly.GetBlocksData(m_objMain_Screen.TableSize))
            ' Reading restarts at the first block of the newly computed block list.
            m_intCurrentMainScreenBlockIndex = 0
            ' ReDim takes the upper bound, so the buffer holds TableSize + 1 bytes; a TableSize of
            ' 100 gives indices 0 to 100.
            ReDim m_arrayByteMainScreenData(m_objMain_Screen.TableSize)
        Else
            Utilities.WriteErrorToFile("cControl_PlatinumPro", "InitMainScreenTableData", 0, 0, "Failed To get Main Screen Size from Controller.", 0, False, "", False)
        End If

    End Sub

    Protected Sub ShowStatusParametersValuesInMainScreen()
        ' An exception skips all later updates, while earlier ones stay applied.
        Try

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Day, m_objMain_Screen.Day, m_intControllerNumber)
            m_intGrowthDay = CShort(m_objMain_Screen.Day)
            m_objTablesConfigurator.growthday = m_intGrowthDay
            Dim intCurrentTime As Object = m_objMain_Screen.Time
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Time, intCurrentTime, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CurrentTemperatureCurveName, m_objMain_Screen.TemperatureCurve, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HouseMode, m_objMain_Screen.HouseMode, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentMode, m_objMain_Screen.Vent_Mode, m_intControllerNumber)

            Dim strPrecisionLevel As Object = ""
            ' Outside Sealed vent mode the precision level is sent as an empty string, and a level
            ' of 0 shows as a blank.
            If m_objProgramConfigData.VentMode = VentMode.Sealed Then
                strPrecisionLevel = m_objMain_Screen.PrecisionLevel
                If strPrecisionLevel = 0 Then
                    strPrecisionLevel = " "
                End If
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PrecisionLevel, strPrecisionLevel, m_intControllerNumber)

            Dim strExtraStage As String = ""
            Dim intMemoryVersion As Object = m_objTablesConfigurator.MemoryVersion
            ' Memory versions from Core_2016 through Maxi_V18 inclusive never get the feeding
            ' suffix; outside that range, only FarmNet Pro types can.
            If intMemoryVersion >= Memory_Version.Core_2016 AndAlso intMemoryVersion <= Memory_Version.Maxi_V18 Then
            Else
                Select Case m_enumControllerType
                    Case ControllerType.FarmNet_Pro, ControllerType.FarmNet_Pro2, ControllerType.FarmNet_Pro3, ControllerType.FarmNet_ProE

                        If m_objMain_Screen.IsFeeding = True Then
                            strExtraStage = " / " & Language("COMMON_Feeding")
                        End If
                End Select
            End If

            ' While feeding, a setpoint of 24 is shown as "24 / " followed by the localized
            ' feeding text.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CurrentTemperatureSetPoint, m_objMain_Screen.Set_Temperature & strExtraStage, m_intControllerNumber)

            ' The reminder setpoint is kept apart from the displayed text; CShort rounds half to
            ' even, so 22.5 becomes 22.
            m_objTablesConfigurator.SetTemperature = m_objMain_Screen.Set_Temperature_ForReminder
            m_intControllerCurrentSetTemperature = CShort(m_objMain_Screen.Set_Temperature_ForReminder)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OffsetTemperature, m_objMain_Screen.OffsetTemperature, m_intControllerNumber)
            m_floatTargetPressure = CSng(m_objMain_Screen.Target_Pressure)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TargetPressure, m_objMain_Screen.Target_Pressure, m_intControllerNumber)
            ParseMainScreenStatusFlags()
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cycle, m_objMain_Screen.Cycle, m_intControllerNumber)
            m_intFlockNumber = CInt(m_objMain_Screen.Flock)

        Catch ex As Exception
            Utilities.WriteErrorToFile("PlatinumPro", "ShowStatusParametersValuesInMainScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)

        End Try
    End Sub

End Class
