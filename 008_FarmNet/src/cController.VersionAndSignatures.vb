' Gives the shared controller base class its version, signature and settings-mode handling, plus
' menu, main-screen, chart, relay-test and cell-validation helpers. SetControllerVersion reads a
' version record from the controller and derives the controller type, version numbers and memory
' version, storing them in fields and in the controller info structure. The two settings-mode
' methods move m_enumReadingTableProcessState through per-stage option lists (in-process, reload,
' done), and each returns at once if its in-process state is already set, so both can be polled
' repeatedly. Most Load*, signature and status members are overridable stubs that return True,
' False or an empty string, and controller-specific subclasses replace them.
Imports Velvono.Common
Imports System.Collections.Concurrent
Imports Velvono.Common.HelpFarmNetSupport
Imports DalnoMex
Imports Velvono.Controllers
Imports SolnoLio
Partial Public MustInherit Class cController


#Region "New GUI MainMenu"

    ''' <summary>
    ''' Looks up the display name for a submenu key by scanning each level-1 main menu item and its
    ''' level-1 submenu items; the first match returns the language name resolved against that main
    ''' item. If no submenu holds the key, the key itself is returned, e.g. an unknown key "Foo"
    ''' comes back as "Foo".
    ''' </summary>
    ReadOnly Property SubMenuLangaugeNameBySubMenuKey(ItemKey As String) As String
        Get
            Dim mainMenuItemsList As New List(Of String)
            Dim subMenuItemsList As New List(Of String)

            Dim subItem As String
            Dim itemName As String

            m_objControllerMenus.MainMenuItemsList(mainMenuItemsList, 1)

            For Each mainitem In mainMenuItemsList

                ' The one subMenuItemsList instance is reused for every main item in the loop.
                m_objControllerMenus.MenuItemsList(subMenuItemsList, mainitem, 1)

                For Each subItem In subMenuItemsList
                    If subItem = ItemKey Then
                        ' The matching main item is used as the parent, so a key listed under two
                        ' main items resolves under the first one enumerated.
                        itemName = Me.SubMenuItemLangaugeNameByKey(mainitem, ItemKey)
                        Return itemName
                    End If
                Next
            Next

            subMenuItemsList.Clear()
            DisposeObject(subMenuItemsList)
            mainMenuItemsList.Clear()
            DisposeObject(mainMenuItemsList)
            ' Fallback when no submenu matched: the raw key is shown instead of a translated name.
            Return ItemKey
        End Get
    End Property


    ReadOnly Property MenuItemsIconID(ParentMenu As String, MenuItemKey As String) As Integer
        Get
            ' Pure pass-through to the menu object; nothing is cached here.
            Return m_objControllerMenus.MenuItemsIconID(ParentMenu, MenuItemKey)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The type is UInteger, so the stored index can never be negative.
    ''' </summary>
    Public Property RequestedControlleHistoryTableCurrentIndex As UInteger
        Get
            Return m_intRequestedControlleHistoryTableCurrentIndex
        End Get
        Set(ByVal value As UInteger)
            m_intRequestedControlleHistoryTableCurrentIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The base class reports a single analog card; subclasses with more cards override this.
    ''' </summary>
    Public Overridable ReadOnly Property NumberOfAnalogInoutCards As Byte
        Get
            'base controler only for back comp.
            Return 1
        End Get
    End Property

    Public ReadOnly Property SaveAndLoadEnabeld As Boolean
        Get
            Return m_boolSaveAndLoadEnabeld
        End Get

    End Property

    Public Property ColumnIndexInMainScreenGrid As Integer
        Get
            Return m_intColumnIndexInMainScreenGrid
        End Get
        Set(value As Integer)
            m_intColumnIndexInMainScreenGrid = value
        End Set
    End Property

    ''' <summary>
    ''' this is for the setting to know the cfm name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property CFM As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' in the following format:  10(17.7%)
    ''' </returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property CFMPercentage As String
        Get
            ''backword compat
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property CycleStatus As String
        Get
            'dummy
            Return ""
        End Get

    End Property

    Public Overridable ReadOnly Property CycleTime As String
        Get
            'dummy
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property LightStatus(ByVal LightMainScreenKey As MainScreenParametersKeys) As String
        Get
            ' in case need to implement ..
            Dim localParam As Short = m_listLightMainScreenKeyToLightDeviceID(LightMainScreenKey)
            ' Maps the main-screen key to a light device id through
            ' m_listLightMainScreenKeyToLightDeviceID, then passes that id as both bounds of the
            ' relay count for Light devices.
            Return Me.count_active_relays(localParam, localParam, Velvono.Common.FarmNetDeviceType.Light, False)

        End Get
    End Property


    ''' <summary>
    ''' get the device value in 0..255
    ''' </summary>
    ''' <param name="LightMainScreenKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property DimmerValue(ByVal LightMainScreenKey As MainScreenParametersKeys) As String
        Get
            ' in case need to implement ..

            Dim localParam As Short = CType(LightMainScreenKey, Integer) - 167
            ' The index is the key's numeric value minus 167, so a key whose value is 170 reads
            ' light status entry 3.
            Return m_objMainScreen.LightStatus(localParam)

        End Get
    End Property


#Region "Spcial Table History Data Managment"

    Public WriteOnly Property ForSensorDBUpload As Boolean
        Set(ByVal value As Boolean)
            ' Write-only flag, stored in m_boolForUpload for reads elsewhere in the class.
            m_boolForUpload = value

        End Set
    End Property

    Public WriteOnly Property CommandsData As XElement
        Set(ByVal value As XElement)
            ' The previous commands element goes to DisposeObject before it is replaced, and the
            ' new element is then shared with the tables configurator, so both refer to the same
            ' XElement.
            DisposeObject(m_objControllerCommandsData)
            m_objControllerCommandsData = value
            m_objTablesConfigurator.m_objControllerCommandsSet = value
        End Set
    End Property

    Protected Sub GetTableSizeAndVersion(TableCommandID As Short, ByRef TableVersion As Short, ByRef TableSize As Integer)
        ' Reads version and size for a table command from the element stored by CommandsData, so
        ' that setter must have run first.
        GetCommandData(TableCommandID, TableVersion, TableSize, m_objControllerCommandsData)
    End Sub

#End Region

    Protected Overridable Sub LoadIODevicesDefinition(Optional ByVal Signature As String = "")
        ' to be  implemented by overriden in crected class
    End Sub

    ''' <summary>
    ''' clear list used to release objects used by tables group 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub ClearTableRelatedObjectsList()
        ' Creates the list on first use and otherwise empties it in place, so code holding the
        ' same reference (such as the InitializeTable call in ReloadControllerDataInSettingMode)
        ' sees the cleared list.
        If _TableRelatedObjectList Is Nothing Then
            _TableRelatedObjectList = New List(Of Object)
        Else
            _TableRelatedObjectList.Clear()
        End If

    End Sub

    
    ''' <summary>
    ''' Reads the version record for m_intControllerNumber and either checks it against the stored
    ''' controller info (reconnect) or records it as this controller's version. Returns False when
    ''' the read fails, throws, or a reconnect finds a different major or minor number; version
    ''' fields are updated only on the non-reconnect path.
    ''' </summary>
    Public Function SetControllerVersion(Optional ByVal IsReconnect As Boolean = False) As Boolean
        Dim objVersion As Object

        Try
            ' objVersion is typed Object, so members such as VersoftMajor and MemoryVersion are
            ' bound late, at run time.
            objVersion = New SolnoLio.Version(m_enumControllerType, m_objCommincationMessageAssembly, IsBigEndian)

            If objVersion.ReadDataAndControlType(m_intControllerNumber, 0) Then

                ' CopyData runs only after ReadDataAndControlType has succeeded.
                objVersion.CopyData(DataDirection.ToServer)

            Else
                WriteErrorToFile("cController", _
                                "SetControllerVersion", _
                                 m_intControllerNumber, 0, _
                                "Failed to read controller version", _
                                0)

                Return False
            End If

        Catch ex As Exception
            WriteErrorToFile("cController", _
                            "SetControllerVersion", _
                             m_intControllerNumber, 0, _
                             "Error while trying to read controller version: " & ex.ToString, 0)
            Return False
        End Try

        ' On reconnect only major and minor are compared with ControllerInfo; the revision is not
        ' checked and no field is overwritten before returning.
        If IsReconnect Then

            If ControllerInfo.ControllerVersionMajor <> objVersion.VersoftMajor Then
                WriteErrorToFile("cController", _
                             "SetControllerVersion", _
                             m_intControllerNumber, 0, _
                            "Controller found in the re-connect process do not match the one that was lost", _
                            0)

                Return False
            End If

            If ControllerInfo.ControllerVersionMinor <> objVersion.VersoftMinor Then
                WriteErrorToFile("cController", _
                                 "SetControllerVersion", _
                                 m_intControllerNumber, 0, _
                                "Controller found in the re-connect process do not match the one that was lost", _
                                0)

                Return False
            End If

            Return True
        End If

        ' Builds the text version with a two-digit minor and revision, e.g. major 3, minor 5,
        ' revision 2 gives "3.05r02".
        m_strControllerActualVersion = CStr(objVersion.VersoftMajor & "." & String.Format("{0:00}", objVersion.VersoftMinor) & "r" & String.Format("{0:00}", objVersion.VersoftRevision))
        ' Memory version defaults to -1 and is replaced only on the controller-type paths below.
        CtrlMemoryVersion = -1

        CtrlVerMajor = objVersion.VersoftMajor

        If m_enumControllerType = ControllerType.ControlRH5M Or m_enumControllerType = ControllerType.ControlRHFSE Then
            ' Only a reported type from 1 to 20 is accepted; e.g. a reported 3 sets the enum to
            ' 1103, while 0 or 21 leaves the type unchanged.
            If 1100 + objVersion.ControllerType > 1100 And 1100 + objVersion.ControllerType < 1121 Then
                m_enumControllerType = 1100 + objVersion.ControllerType
                'in version 3.13 rh5m od placed in the ram of 4 and the rh fse od placed in the rah of 3
                'in old version (3.10 or lower) od placed in the falsh (and in the old address) this need supprot in previous od conversion.
                If (CtrlVerMajor = 4 Or CtrlVerMajor = 3) And objVersion.VersoftMinor < 12 Then
                    ' Majors 3 and 4 with a minor below 12 keep -1, e.g. 4.10 gives -1 while 4.13
                    ' or 3.12 take MemoryVersion.
                    CtrlMemoryVersion = -1
                Else
                    CtrlMemoryVersion = CType(objVersion.MemoryVersion, Integer)
                End If
            End If

            ' The ARM flag uses the raw major, so any 4.x controller counts as ARM even when
            ' CtrlVerMajor is lowered to 3 below.
            m_objTablesConfigurator.ArmControllerType = IIf(objVersion.VersoftMajor >= 4, True, False)
            ' change default for  supported bigger tunnel and more tables drasticlly
            If (objVersion.VersoftMajor = 4 And objVersion.VersoftMinor < 5) Then
                ' Versions 4.00 to 4.04 are stored as major 3 in CtrlVerMajor, while
                ' m_strControllerActualVersion, built earlier, still shows 4.0x.
                CtrlVerMajor = 3
            End If
        Else
            If m_enumControllerType > 1100 Then
                ' Other controller types read a memory version only when their enum value is above
                ' 1100; the rest keep -1.
                CtrlMemoryVersion = CType(objVersion.MemoryVersion, Integer)
            End If

        End If

        CtrlVerMinor = objVersion.VersoftMinor
        CtrlVerRevision = objVersion.VersoftRevision


        m_structControllerInfo.ClassName = Me.GetType().Name

        m_structControllerInfo.strControllerType = m_enumControllerType.ToString

        ' A controller type already stored in the info structure is kept; only an unset
        ' NONE_SELECT value takes the current enum.
        If m_structControllerInfo.ControllerType = ControllerType.NONE_SELECT Then
            m_structControllerInfo.ControllerType = m_enumControllerType
        End If

        ' Each summary line starts with a newline and two tabs; the version shown comes from the
        ' m_intControllerVer* fields, and Val puts the enum's numeric value in brackets.
        Dim runSummary As String = String.Format("{0}{1}{1}Controller Type: {2}{0}{1}{1}Controller version: {3}{0}{1}{1}Memory Version:{4}",
                          vbNewLine,
                          vbTab,
                          m_enumControllerType.ToString & " (" & Val(m_enumControllerType) & ")",
                          m_intControllerVerMajor & "." & m_intControllerVerMinor & "." & m_intControllerVerRevision,
                          objVersion.MemoryVersion)

        WriteLoggerFile("cController", "setControllerVersion", m_intControllerNumber, 0, runSummary, 0, True, False, "", False, True)

        Return True

    End Function

    ''' <summary>
    ''' This virtual used for controller type that do have signature that can be read 
    ''' </summary>
    ''' <param name="UpdateSignature"></param>
    ''' <param name="FirstLoad">In order to know if it's the first load</param>
    ''' <remarks></remarks>
    Public Overridable Function GetControllerSignature(Optional ByVal UpdateSignature As Boolean = False, Optional FirstLoad As Boolean = False) As Boolean
        ' The base class has no readable signature, so it always reports success without reading
        ' anything.
        Return True
    End Function

    ''' <summary>
    ''' Settings-mode signature check for the current m_enumReadingTableProcessStage: it reads the
    ''' controller's system, program and IO-map signatures and sets the stage's reload state when
    ''' the change flag is set, otherwise the done state. Controllers without signature support
    ''' (m_boolSupportSignatureBL False) go straight to done.
    ''' </summary>
    Public Sub CheckControllerSignatureInSettingMode()
        Dim ctlSignature As cSignature
        Dim sigSystem As String
        Dim sigProgram As String
        Dim sigIOMap As String

        'Signature object
        If m_enumReadingTableProcessState = m_listEnumCheckSignatureInProccesStateOptions(m_enumReadingTableProcessStage) Then Return

        ' Writing the in-process state right after the guard makes any later call for the same
        ' stage return at once until a final state is written.
        m_enumReadingTableProcessState = m_listEnumCheckSignatureInProccesStateOptions(m_enumReadingTableProcessStage)
        If m_boolSupportSignatureBL Then
            ctlSignature = New cSignature
            Try

                WriteLoggerFile("cController", _
                                "CheckControllerSignatureAfterTransmitTable", _
                                m_intControllerNumber, 0, _
                                "Read Controller " & m_intControllerNumber & _
                                " Signature Data After Transmit table: " & _
                                TableObj.GetType().Name, 0, True, True, "", False, False)

                ' The signature table is initialized with the shared tables configurator and no
                ' related-objects list.
                ctlSignature.InitializeTable(m_objTablesConfigurator, Nothing)

                'Read controller's signatures
                WriteLoggerFile("cController", _
                               "CheckControllerSignatureAfterTransmitTable", _
                               m_intControllerNumber, 0, _
                               "Get Controller " & m_intControllerNumber & _
                               " Signature Data.", 0, config_set.DebugSet.LogScanProcess, True, "", False, False)

                If ctlSignature.ReadData(m_intControllerNumber, 0) Then

                    ctlSignature.CopyData(DataDirection.ToServer)
                    sigSystem = ctlSignature.GetSignature(SignatureType.System)
                    sigProgram = ctlSignature.GetSignature(SignatureType.Program)
                    sigIOMap = ctlSignature.GetSignature(SignatureType.IOMAP)

                    ' Passes the three signatures to the overridable UpdateAllSignatures, which is
                    ' empty in this base class, so only overrides act on them.
                    UpdateAllSignatures(sigSystem, sigProgram, sigIOMap)

                    ' The change flag is read through a cast to cControl_PlatinumPro; on any other
                    ' instance type the cast throws, and the Catch below then sets the done state.
                    If CType(Me, cControl_PlatinumPro).ControllerSignatureChanged Then
                        ' A changed signature sets the stage's reload state instead of done, and
                        ' the signature object is disposed before the early return.
                        m_enumReadingTableProcessState = m_listEnumReloadConfigStateOptions(m_enumReadingTableProcessStage)
                        DisposeObject(ctlSignature)
                        Return
                    End If
                End If

                WriteLoggerFile("cController", "CheckControllerSignatureAfterTransmitTable",
                                             m_intControllerNumber, 0,
                                             "Controller " & m_intControllerNumber & " Signature not change",
                                             0, config_set.DebugSet.LogScanProcess, True, "", False, False)

                ' Reached when the read fails as well as when the signatures are unchanged; both
                ' cases end in the done state.
                m_enumReadingTableProcessState = m_listEnumDoneStateOptions(m_enumReadingTableProcessStage)

            Catch ex As Exception
                ' Any exception also ends the stage as done, so the process is not left in the
                ' in-process state.
                m_enumReadingTableProcessState = m_listEnumDoneStateOptions(m_enumReadingTableProcessStage)
                WriteErrorToFile("cController", _
                                "CheckControllerSignatureAfterTransmitTable",
                                 m_intControllerNumber, 0, ex.ToString, 0)
            End Try
            DisposeObject(ctlSignature)
        Else
            ' linkial do not support signaute ,ust pass 
            m_enumReadingTableProcessState = m_listEnumDoneStateOptions(m_enumReadingTableProcessStage)
        End If
    End Sub

    ''' <summary>
    ''' Settings-mode configuration reload, guarded by the stage's in-process state in the same way
    ''' as the signature check: it reloads site data, then re-reads the chosen table from the
    ''' controller, and the Finally block sets the done state whether or not the read worked.
    ''' </summary>
    Public Sub ReloadControllerDataInSettingMode()
        Dim objTable As SolnoLio.cTable


        'Signature object
        If m_enumReadingTableProcessState = m_listEnumReloadConfigInProcessStateOptions(m_enumReadingTableProcessStage) Then Return

        m_enumReadingTableProcessState = m_listEnumReloadConfigInProcessStateOptions(m_enumReadingTableProcessStage)
        If m_boolSupportSignatureBL Then
            objTable = TableObj

            Try
                ' Stages after ReadCurrentBL read the settings table (SetTableObj) instead of the
                ' main table.
                If m_enumReadingTableProcessStage > ReadingTableProcessStage.ReadCurrentBL Then
                    objTable = SetTableObj
                End If

                WriteLoggerFile("cController", _
                                "ReloadControllerDataAfterTransmitTable", _
                                m_intControllerNumber, 0, _
                                "Read Controller " & m_intControllerNumber & _
                                " Configuration Data After Transmit table: " & _
                                TableObj.GetType().Name, 0, True, True, "", False, False)

                ' Site data is reloaded before the table is read.
                mySite.ReloadControllerDataAfterTransmitTable()
                ' The table size must be copied into the configurator before InitializeTable,
                ' which receives that configurator together with the shared related-objects list.
                m_objTablesConfigurator.TableSize = objTable.TableSize
                objTable.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
                objTable.ReadData(m_intControllerNumber, 0)

            Catch ex As Exception
                WriteErrorToFile("cController", _
                                "CheckControllerSignatureAfterTransmitTable", _
                                 m_intControllerNumber, 0, ex.ToString, 0)
            Finally
                m_enumReadingTableProcessState = m_listEnumDoneStateOptions(m_enumReadingTableProcessStage)
            End Try
        Else
            ' linkial do not support signaute ,ust pass 
            m_enumReadingTableProcessState = m_listEnumDoneStateOptions(m_enumReadingTableProcessStage)
        End If
    End Sub


    Protected Function CheckIfMainscreenParameterExistInControllerList(ByVal ParameterName As String) As Integer
        Dim intParamIndex As Integer

        ' Returns the position of the name in the list, or -1 when the list lacks it.
        intParamIndex = m_listMainScreenParametersNames.IndexOf(ParameterName)

        Return intParamIndex

    End Function

#Region "Controller Signature Loading Option "



    ''' <summary>
    ''' set the current signature in the start of the proccess 
    ''' </summary>
    ''' <param name="SystemSignature"></param>
    ''' <param name="ProgramSignature"></param>
    ''' <param name="IOMapSignature"></param>
    ''' <remarks> this function need to overriden in class that work with signature 
    ''' in this class it's empty as the signature not support in the control i3 ..</remarks>
    Public Overridable Sub SetControllerSignatures(ByVal SystemSignature As String, ByVal ProgramSignature As String,
                                                   ByVal IOMapSignature As String)
    End Sub


    ''' <summary>
    ''' called from thenew signture thread after got a change - will set all the sginature 
    ''' this function to be overriden for controller that work with signature 
    ''' </summary>
    ''' <param name="SystemSignature"></param>
    ''' <param name="ProgramSignature"></param>
    ''' <param name="IOMapSignature"></param>
    ''' <remarks></remarks>
    Public Overridable Sub UpdateAllSignatures(ByVal SystemSignature As String, ByVal ProgramSignature As String, ByVal IOMapSignature As String)
    End Sub
#End Region

    ''' <summary>
    ''' The definition-loading hooks below return True without doing anything, so callers go on as
    ''' if loading succeeded unless a subclass overrides them.
    ''' </summary>
    Public Overridable Function LoadDevicesGroupDefinition() As Boolean
        'dummy need to be overloaded
        Return True
    End Function

    ''' <summary>
    ''' <list> load controller part as there are newer reading option 
    '''   <item> Controller sperial setting </item>
    '''   <item> MainScreenParameterList </item>
    ''' </list> 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function LoadControllerHardwareMap() As Boolean
        Return True
    End Function

    
    Public Overridable Function LoadDevicesGroupsDefinition() As Boolean
        ' dummy need to be overloaded
        Return True
    End Function

    Public Overridable Function LoadIOMap() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' IOMap is passed ByRef, so an override can replace the caller's map object and not only fill
    ''' it.
    ''' </summary>
    Public Overridable Function LoadOutputDevicesMap(ByRef IOMap As IOMap) As Boolean
        Return True
    End Function

    Public Overridable Function LoadInputDevicesMap(ByRef IOMap As IOMap) As Boolean
        Return True
    End Function

    Public Overridable Function LoadOutputDevicesGroupDefinition(ByRef DevicesGroupsDefinition As DalnoMex.DevicesGroup) As Boolean
        Return True
    End Function

    Public Overridable Function LoadInputDevicesGroupDefinition(ByRef DevicesGroupsDefinition As DalnoMex.DevicesGroup) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The base returns False, meaning no configuration load process was started.
    ''' </summary>
    Public Overridable Function StartConfigurationLoadProcess() As Boolean
        'virtaul override only in trekker need to be called in class per contorller 
        Return False
    End Function

    Public Overridable Function ConfigurationLoadSucceded() As Boolean
        ' Returns the flag that ReceiveOnce sets to True in the base class.
        Return m_boolLoadConfigProcessSucceded
    End Function


    ''' <summary>
    ''' Initializes the shared main-screen object from the tables configurator; an override can
    ''' supply its own main-screen list.
    ''' </summary>
    Public Overridable Sub InitMainScreenTableData()
        ' init the main screen table data as the control have his own main screen object list  
        ' meanwhile call to base cls (dataseriver)
        m_objMainScreen.InitializeTable(m_objTablesConfigurator)
    End Sub

    ''' <summary>
    ''' a nee tunel and shoud change for it 
    ''' newly added parameter list 
    ''' </summary>
    ''' <param name="controller_major_version"></param>
    ''' <param name="controller_minor_version"></param>
    ''' <param name="MainScreenParameterList"></param>
    ''' <remarks></remarks>
    Public Overridable Sub InitControllerVersion(ByVal controller_major_version As Integer,
                                        ByVal controller_minor_version As Integer,
                                        ByVal MainScreenParameterList As clsMainScreenParametersManager)
        'empty virtual override in tunetl control class

    End Sub


    Public Overridable Sub ReceiveOnce()
        m_boolLoadConfigProcessSucceded = True
    End Sub

    ''' <summary>
    ''' this function called from the main form 
    ''' on every control ,(here is the base work) ,for tnl controller 
    ''' need to be overrided and control differently ,for the nre one
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub LoadChart()
        ' Application folder, passed to the table's chart routine.
        Dim startupPath As String = My.Application.Info.DirectoryPath

        If Nothing IsNot TableObj Then

            Dim colId As Integer
            ' Copies each grid header text onto the DataTable column caption with the same index,
            ' so the chart labels follow the grid; the grid needs at least as many columns as the
            ' table.
            For colId = 0 To m_dtObjTableData.GetDataTable.Columns.Count - 1
                m_dtObjTableData.GetDataTable.Columns(colId).Caption = g_frmMainForm.dogGrid.Columns(colId).HeaderText
            Next

            ' The chart title is the application title followed by the house label and the
            ' controller number; a False result shows an information box instead of a chart.
            If Not TableObj.LoadChart(m_dtObjTableData, startupPath, My.Application.Info.Title & ", " & Language("COMMON_House") & ":" & m_intControllerNumber) Then
                MessageBox.Show(Language("COMMON_No_Graph"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub


    ''' <summary>
    ''' refresh the relay table
    ''' move from the main form
    ''' hook to be replace by call from the control
    ''' </summary>
    Public Sub RefreshRelaysTables()
        ' call procces relay table
        _RelayTestStatus = RelayTestStaus.InProcces
        ' Status is set to InProcces before reading, and every exit path below replaces it with a
        ' final status.
        Try
            Dim readSucceeded As Boolean
            ' The inner Try separates read failures (CommunicationFailure, then return) from
            ' failures while copying data or setting languages, which the outer Catch reports as
            ' Failure.
            Try
                readSucceeded = g_objRelaysTest.ReadData(m_intControllerNumber, 0)
            Catch readEx As Exception
                _RelayTestStatus = RelayTestStaus.CommunicationFailure
                WriteErrorToFile("cController", _
                                "RefreshRelaysTables",
                                 m_intControllerNumber, 0, readEx.ToString, 0)
                Return
            End Try

            If readSucceeded Then
                g_objRelaysTest.CopyData(DataDirection.ToServer)

                If IsNothing(g_objRelaysTest.LangCollection) Then g_objRelaysTest.LangCollection = m_objLanguageControl

                ' The language collection is always set to this controller's language control,
                ' then switched to the globally configured language index.
                g_objRelaysTest.LangCollection = m_objLanguageControl
                g_objRelaysTest.LangCollection.CurrentSelectedLanguage = config_set.global_set.languageIndex
                _RelayTestStatus = RelayTestStaus.Success
            Else
                ' A read that returns False without throwing is reported as NoData rather than as
                ' a failure.
                _RelayTestStatus = RelayTestStaus.NoData
            End If

        Catch ex As Exception
            WriteErrorToFile("cController", _
                            "RefreshRelaysTables",
                             m_intControllerNumber, 0, ex.ToString, 0)
            _RelayTestStatus = RelayTestStaus.Failure

        End Try
    End Sub

    ''' <summary>
    ''' general validation - as  placeholder for changees for BMB and other controllers that not using the same validation as the  mainfarm.new send_to..
    ''' </summary>
    ''' <param name="row_number"></param>
    ''' <param name="col_number"></param>
    ''' <remarks></remarks>
    Public Overridable Sub CheckValAll(ByVal row_number As Integer, ByVal col_number As Integer)
        ' Points the table wrapper at the main form's current DataTable before validating the
        ' cell; any exception is discarded without logging.
        Try
            m_dtObjTableData.GetDataTable = g_frmMainForm.dt_tables
            TableObj.ValueValidation(row_number, col_number, m_dtObjTableData)
        Catch ex As Exception
        End Try
    End Sub


    Public Overridable Sub CheckValSet(ByVal row_number As Integer, ByVal col_number As Integer)
        ' The three CheckValSet variants differ only in which settings-form DataTable is
        ' validated: set_form.dt here, and the DataSource of datagrid2 or datagrid3 in the others.
        dogTableSet.GetDataTable = set_form.dt
        SetTableObj.ValueValidation(row_number, col_number, dogTableSet)
    End Sub

    Public Overridable Sub CheckValSet2(ByVal row_number As Integer, ByVal col_number As Integer)
        ' DataSource must hold a DataTable for this CType to succeed.
        dogTableSet.GetDataTable = CType(set_form.datagrid2.DataSource, DataTable)
        SetTableObj.ValueValidation(row_number, col_number, dogTableSet)

    End Sub

    Public Overridable Sub CheckValSet3(ByVal row_number As Integer, ByVal col_number As Integer)

        dogTableSet.GetDataTable = CType(set_form.datagrid3.DataSource, DataTable)
        SetTableObj.ValueValidation(row_number, col_number, dogTableSet)

    End Sub

End Class
