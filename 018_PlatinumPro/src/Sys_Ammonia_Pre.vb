' Edits the ammonia pre-treatment set point as a two-row grid: a below-heat yes/no flag, a
' treatment code and a fan device ID. InitializeTable must run first, since it creates the
' settings object and fills two parallel combo lists, one of display texts and one of device IDs.
' CopyData moves the three fields through conv_buf and, toward the grid, turns the treatment code
' into the selected-entry text. ValueValidation records the text picked in row 1. UpdateStruct
' turns that text back into a treatment code and turns the combo index into a fan ID.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.Windows.Forms
Public Class Sys_Ammonia_Pre
    Inherits ConnectDeviceToDeviceTableBaseClass
    ''' <summary>
    ''' The settings block. CopyDataVer copies these fields in declaration order, and sizeof of an
    ''' instance sets the table data size. Being a class, m_structAmmonia is Nothing until
    ''' InitializeTable creates it, so the properties below need that call first.
    ''' </summary>
    Private Class Ammonia_PreTreatment
        Public Treatment_Below As Byte
        Public Ammonia_Treatment As Byte
        Public Fan As Integer
    End Class

    Private m_structAmmonia As Ammonia_PreTreatment

    Public Sub New()
        ' No file names this set point's command: a free number after the last the tables name.
        m_intTableCommandID = 314
    End Sub


    Public Property Fan() As Integer
        Get
            Return m_structAmmonia.Fan
        End Get
        Set(ByVal value As Integer)
            m_structAmmonia.Fan = value
        End Set
    End Property

    ''' <summary>
    ''' Only Addr is set, from Fan, in CopyDataVer; its group display name and DeviceNumber then
    ''' build the fan text shown in the grid.
    ''' </summary>
    Private FanId As DeviceID


    ''' <summary>
    ''' Display texts for the treatment combo. Entry k here pairs with entry k of m_intComboList,
    ''' because UpdateStruct uses the chosen combo index to read the fan ID.
    ''' </summary>
    Private m_strComboList As New List(Of String)
    Private m_intComboList As New List(Of Integer)

    ''' <summary>
    ''' Text of the row 1 selection. CopyDataVer sets it when loading toward the grid and
    ''' ValueValidation sets it on edit; UpdateStruct reads it to pick the treatment code.
    ''' </summary>
    Private m_strSelectedDevice As String

    Public Property StrComboList() As List(Of String)
        Get
            Return m_strComboList
        End Get
        Set(ByVal value As List(Of String))
            m_strComboList = value
        End Set
    End Property

    Public Property IntComboList() As List(Of Integer)
        Get
            Return m_intComboList
        End Get
        Set(ByVal value As List(Of Integer))
            m_intComboList = value
        End Set
    End Property

    Public Property strSelectedDevice() As String
        Get
            Return m_strSelectedDevice
        End Get
        Set(ByVal value As String)
            m_strSelectedDevice = value
        End Set
    End Property


    Public Property AmmoniaBelowheat() As Byte
        Get
            Return Me.m_structAmmonia.Treatment_Below
        End Get
        Set(ByVal value As Byte)
            Me.m_structAmmonia.Treatment_Below = value
        End Set
    End Property

    Public Property AmmoniaTreatment() As Byte
        Get
            Return Me.m_structAmmonia.Ammonia_Treatment
        End Get
        Set(ByVal value As Byte)
            Me.m_structAmmonia.Ammonia_Treatment = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A new object starts with all three fields at zero, and both lists are cleared so that
        ' repeated calls don't pile up duplicate entries.
        m_structAmmonia = New Ammonia_PreTreatment

        m_strComboList.Clear()
        m_intComboList.Clear()

        ' Entries 0 and 1 are the two non-fan choices; both pair with NONE_DEVICE_ID in
        ' m_intComboList, so picking either one sets Fan to that ID.
        m_strComboList.AddRange(New String() {Language.Item("PP_TreatmentBy0"), Language.Item("PP_Level")})

        'add combo list.  exhaust/tunnel ,digital/analog
        m_strComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.DigitalFourteenWithAddress, True).Select(Function(x) m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DigitalFourteenWithAddress) & x.ToString))
        ' Each entry is a group display name joined to a device number; exhaust entries come
        ' before tunnel entries, the same order in which their IDs are added to m_intComboList.
        m_strComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.DigitalFourteen, True).Select(Function(x) m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DigitalFourteen) & x.ToString))
        m_strComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.DoubleEight_V2, True).Select(Function(x) m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DoubleEight_V2) & x.ToString))

        m_strComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.DigitalFourteenWithAddress, True).Select(Function(x) m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DigitalFourteenWithAddress) & x.ToString))
        m_strComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.DigitalFourteen, True).Select(Function(x) m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DigitalFourteen) & x.ToString))
        m_strComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.DoubleEight_V2, True).Select(Function(x) m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DoubleEight_V2) & x.ToString))

        ' Two placeholders keep the ID list aligned with the two fixed texts at the head of
        ' m_strComboList.
        m_intComboList.AddRange(New Integer() {m_objDevicesGroupsManager.NONE_DEVICE_ID, m_objDevicesGroupsManager.NONE_DEVICE_ID})

        m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.Digital, True))

        m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Digital, True))

        m_intTotalTableDataSize = Utilities.sizeof(m_structAmmonia)
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer(data_direction)
    End Sub
    ''' <summary>
    ''' The same offset variable, starting at 1, goes to each call, so the field order here fixes
    ''' the layout in conv_buf.
    ''' </summary>
    Public Sub CopyDataVer(ByVal data_direction As DataDirection)
        Dim offset As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structAmmonia.Treatment_Below, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structAmmonia.Ammonia_Treatment, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structAmmonia.Fan, data_direction, offset)

        FanId.Addr = m_structAmmonia.Fan

        ' Codes 0 and 1 use the text key PP_TreatmentBy plus the code. Any other code names the
        ' fan by its group display name plus DeviceNumber + 1, so device number 2 shows as 3.
        If data_direction = DataDirection.ToGrid Then
            Select Case m_structAmmonia.Ammonia_Treatment
                Case 0, 1
                    m_strSelectedDevice = Language("PP_TreatmentBy" & m_structAmmonia.Ammonia_Treatment)
                Case Else
                    m_strSelectedDevice = m_objDevicesGroupsManager.GroupNameForDisplay(FanId.Addr) & CStr(FanId.DeviceNumber + 1)
            End Select
        End If
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim idx As Int16
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Column 0 holds fixed labels. In column 1, row 0 is a yes/no combo and row 1 lists
        ' m_strComboList in list order, which keeps combo indexes aligned with m_intComboList.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0") '  0       ;0=no  , 1=yes
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1") '  0       ;0=no  , 1=yes

        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        For idx = 0 To m_strComboList.Count - 1
            dg_display.ComboCellList(1, 1) = m_strComboList.Item(idx)
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0, -1) = Language("Sys_AmmoniaLevel_Struct.AmmoniaTreatmentBelowHeat")
        dg_table(1, 0, -1) = Language("Sys_Ammonia_Treatment")
        ' The flag's value selects the yes/no text, so 1 gives PP_Yes_No1; row 1 shows the text
        ' that CopyDataVer or ValueValidation stored last.
        dg_table(0, 1, -1) = Language("PP_Yes_No" & m_structAmmonia.Treatment_Below)
        dg_table(1, 1, -1) = m_strSelectedDevice

        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim grid_selection As String

        ' The yes/no combo's display value is read as a byte for the flag.
        m_structAmmonia.Treatment_Below = CByte(dg_display(0, 1))
        grid_selection = m_strSelectedDevice

        ' Matching is on text, not index. The two fixed texts give codes 0 and 1, a text
        ' containing the exhaust-fan label gives 2, and one containing the tunnel-fan label gives
        ' 3; a text matching none of these leaves the previous code in place.
        Select Case grid_selection

            Case Language("PP_TreatmentBy0")
                m_structAmmonia.Ammonia_Treatment = 0

            Case Language("PP_Level")
                m_structAmmonia.Ammonia_Treatment = 1

            Case Else

                If InStr(m_strSelectedDevice, Language("Relay_layout_ExhFan")) <> 0 Then
                    m_structAmmonia.Ammonia_Treatment = 2
                ElseIf InStr(m_strSelectedDevice, Language("Relay_layout_TunnelFan")) <> 0 Then
                    m_structAmmonia.Ammonia_Treatment = 3
                End If
        End Select

        ' The combo index picks the fan ID: index 0 or 1 gives NONE_DEVICE_ID, and index 2 gives
        ' the first ID after the two placeholders.
        m_structAmmonia.Fan = m_intComboList.Item(CInt(dg_display(1, 1)))

    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim grid_value As Object = dg_table(row_num, col_num, -1)


        ' Only row 1 is handled. Its text is kept without range checks for UpdateStruct to decode,
        ' and row 0 edits pass unchecked.
        If row_num = 1 Then
            m_strSelectedDevice = CStr(grid_value)

        End If

    End Sub


End Class
