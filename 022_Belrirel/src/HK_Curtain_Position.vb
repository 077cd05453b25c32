' Shows a read-only grid of hot-key curtain positions: one row per curtain, with a label column
' and four data columns. InitializeTable picks the related tables out of the supplied list, and
' every other method relies on those fields being set. ReadData arms the hot-key flag for the
' Cycle layout and then refreshes each related table from the controller. CopyData moves their
' data in the requested direction. ConvertDataFromStructureToDataTable works out which curtains
' are wired to a relay or an analog output and fills their rows. UpdateStruct and ValueValidation
' are empty, so this class writes nothing from the grid back to the structures.
Imports DalnoMex
Public Class HK_Curtain_Position
    Inherits SolnoLio.cTable
#Region "private members "
    Private m_objRelayLayout As RelayLayout
    Private m_objHotKeyFlag As HotKeyFlag
    Private m_objHotKeys As HotKeys

    Private m_objMainScreen As MainScreen
    ''' <summary>
    ''' One flag per curtain, indices 0 to 11 (twelve elements). It is rebuilt on every conversion
    ''' and is true only when some relay or analog output drives that curtain.
    ''' </summary>
    Private m_objCurtainRelays(11) As Boolean
    Private m_objSetCurtain As Sys_CurtainSetup
    Private m_objSetCurtainLevel As Sys_CurtainLevel
    Private m_objAnalogOutput As AnalogOutput

#End Region

#Region "m_objects defined for this tables only"
#End Region

#Region "class' interface"


    ''' <summary>
    ''' initialize the table. in CurveStatus's oytine, getting the object to be initialized in all the overrided 
    ''' even trough they may not be used. if no object may cause the initialization process fail.
    ''' </summary>
    ''' <param name="TablePreferncesSet"></param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        '-------------------------------------
        '   Initialize all the objects related to this table
        '-------------------------------------
        Dim i As Integer
        ' Each related object is matched by its runtime type name. Unlisted types are ignored, and
        ' a later duplicate replaces an earlier one. A type missing from the list leaves its field
        ' Nothing, so any later call on that field throws a NullReferenceException.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name
                Case "RelayLayout"
                    m_objRelayLayout = _RelatedObjects.Item(i)
                Case "HotKeyFlag"
                    m_objHotKeyFlag = _RelatedObjects.Item(i)
                Case "HotKeys"
                    m_objHotKeys = _RelatedObjects.Item(i)
                Case "MainScreen"
                    m_objMainScreen = _RelatedObjects.Item(i)
                Case "Sys_CurtainSetup"
                    m_objSetCurtain = _RelatedObjects.Item(i)
                Case "Sys_CurtainLevel"
                    m_objSetCurtainLevel = _RelatedObjects.Item(i)
                Case "AnalogOutput"
                    m_objAnalogOutput = _RelatedObjects.Item(i)
            End Select
        Next i

    End Sub


    ''' <cource_summary>
    ''' read data from controller
    ''' </cource_summary>
    ''' <param name="Primary">the Primary to communicate with </param>
    ''' <param name="offset">offset in th esturct to read from</param>
    ''' <returns>true if the operation succeed </returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean

        ' The flag is set to Cycle, read, copied into its table and transmitted to the controller
        ' before any other table is read. If the flag read fails, nothing else is read.
        m_objHotKeyFlag.flag = HotKeyLayout.Cycle
        If Not m_objHotKeyFlag.ReadData(Primary, offset) Then Return False
        m_objHotKeyFlag.CopyData(DalnoMex.DataDirection.StructTable)
        m_objHotKeyFlag.TransmitData(Primary)

        ' The reads run in a fixed order and return False at the first failure. Tables after the
        ' failing one are not refreshed, while tables before it keep their new data.
        If Not m_objHotKeys.ReadData(Primary, offset) Then Return False
        If Not m_objRelayLayout.ReadData(Primary, offset) Then Return False
        If Not m_objSetCurtain.ReadData(Primary, offset) Then Return False
        If Not m_objAnalogOutput.ReadData(Primary, offset) Then Return False
        If Not m_objSetCurtainLevel.ReadData(Primary, offset) Then Return False
        If Not m_objMainScreen.ReadData(Primary, offset) Then Return False
        Return True

    End Function
    ''' <summary>
    ''' The hot-key flag is left out of this copy because ReadData already copies and transmits it.
    ''' </summary>
    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        m_objHotKeys.CopyData(data_direction)
        m_objMainScreen.CopyData(data_direction)
        m_objRelayLayout.CopyData(data_direction)
        m_objSetCurtain.CopyData(data_direction)
        m_objAnalogOutput.CopyData(data_direction)
        m_objSetCurtainLevel.CopyData(data_direction)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 0 holds the row labels, so its header is blank. Columns 1 to 4 take their headers
        ' from language keys PPE_HK_Curtain_Pos12 to PPE_HK_Curtain_Pos15.
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(4) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = ""

        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PPE_HK_Curtain_Pos12")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PPE_HK_Curtain_Pos13")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PPE_HK_Curtain_Pos14")
        dg_display.TheDataGrid.Columns(4).HeaderText = Language.Item("PPE_HK_Curtain_Pos15")


        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    ''' <summary>
    ''' Twelve rows, one for each entry in m_objCurtainRelays. Five columns: the label plus four
    ''' data columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intTableTotalRows = 12

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Passes this table's language collection to the curtain setup before Mode is read for
        ' column 1 below.
        m_objSetCurtain.LangCollection = Me.Language
        '------------------------------------------------------------------------------------------------
        ' determine if a curtain is in use and its' address
        ' if the address defined with manual relay the flag is set 
        ' if the address is stage the appropriate flag is set
        '------------------------------------------------------------------------------------------------
        Dim i As Integer
        ' The flags are cleared first so that a curtain no longer assigned since the previous call
        ' is shown as unused.
        For i = 0 To modConsts.Curtains - 1
            m_objCurtainRelays(i) = False
        Next
        ' run on all relays. if found  one in use, set the relay in the flag
        For i = 1 To 40
            ' Relays 1 to 40 are scanned, and any relay assigned to a curtain's open function
            ' marks that curtain as used. Several relays for the same curtain simply set the same
            ' flag again.
            Select Case m_objRelayLayout.Relay(i)
                Case modConsts.Relays.CURT1_OP
                    m_objCurtainRelays(0) = True
                Case modConsts.Relays.CURT2_OP
                    m_objCurtainRelays(1) = True
                Case modConsts.Relays.CURT3_OP
                    m_objCurtainRelays(2) = True
                Case modConsts.Relays.CURT4_OP
                    m_objCurtainRelays(3) = True
                Case modConsts.Relays.CURT5_OP
                    m_objCurtainRelays(4) = True
                Case modConsts.Relays.CURT6_OP
                    m_objCurtainRelays(5) = True
                Case modConsts.Relays.CURT7_OP
                    m_objCurtainRelays(6) = True
                Case modConsts.Relays.CURT8_OP
                    m_objCurtainRelays(7) = True
                Case modConsts.Relays.CURT9_Op
                    m_objCurtainRelays(8) = True
                Case modConsts.Relays.CURT10_OP
                    m_objCurtainRelays(9) = True
                Case modConsts.Relays.CURT11_OP
                    m_objCurtainRelays(10) = True
                Case modConsts.Relays.CURT12_OP
                    m_objCurtainRelays(11) = True
            End Select
        Next
        ' run on all analogs. if found one in use, set the relay in the flag
        For i = 1 To m_objAnalogOutput.AnalogOutCount
            ' Every analog output is checked. A value from CURT1 to
            ' CURT12 maps to curtain index value - CURT1; for example, CURT1 + 3 marks the fourth
            ' curtain. This relies on CURT1..CURT12 being consecutive.
            If m_objAnalogOutput.AnalogOut(i - 1) >= modConsts.Analogs.CURT1 And m_objAnalogOutput.AnalogOut(i - 1) <= modConsts.Analogs.CURT12 Then
                m_objCurtainRelays(m_objAnalogOutput.AnalogOut(i - 1) - modConsts.Analogs.CURT1) = True
            End If
        Next
        '-------------------------------------
        '  row 0 = curtains labels
        '--------------------------
        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 of rows 0 to 11 gets the labels from keys PPE_HK_Curtain_Pos0 to
            ' PPE_HK_Curtain_Pos11.
            dg_table(i, 0) = Language("PPE_HK_Curtain_Pos" & i)
        Next i
        ' Rows are indexed by curtain, so row i shows curtain i+1. Mode is called with 1-based
        ' numbers: row 0 uses Mode(1).
        For i = 0 To modConsts.Curtains - 1
            If m_objCurtainRelays(i) Then

                dg_table(i, 1) = m_objSetCurtain.Mode(i + 1)
                ' Column 2 shows the curtain's first hot-key value. A value of 0 or below shows
                ' the Close text, 100 or above shows the Open text, and anything else shows the
                ' number. For example, 45 shows "45" and 120 shows Open.
                If m_objHotKeys.hot_keys.Curtain(i, 0) <= 0 Then
                    dg_table(i, 2) = Language.Item("PPE_HK_Curtain_Pos_Close")
                ElseIf m_objHotKeys.hot_keys.Curtain(i, 0) >= 100 Then
                    dg_table(i, 2) = Language.Item("PPE_HK_Curtain_Pos_Open")
                Else
                    dg_table(i, 2) = CStr(m_objHotKeys.hot_keys.Curtain(i, 0))
                End If
                ' Column 3 applies the same Close/Open/number rule to the curtain's current
                ' position taken from the main screen.
                If m_objMainScreen.v.Curtains(i) <= 0 Then
                    dg_table(i, 3) = Language.Item("PPE_HK_Curtain_Pos_Close")
                ElseIf m_objMainScreen.v.Curtains(i) >= 100 Then
                    dg_table(i, 3) = Language.Item("PPE_HK_Curtain_Pos_Open")
                Else
                    dg_table(i, 3) = CStr(m_objMainScreen.v.Curtains(i))
                End If
                ' Column 4 shows the curtain's second hot-key value only when calibration stages
                ' are in use; otherwise it shows "--".
                If m_objSetCurtainLevel.StagesForCalibration = modConsts.Hmi_Relays.Not_Used Then
                    dg_table(i, 4) = "--"
                Else
                    dg_table(i, 4) = m_objHotKeys.hot_keys.Curtain(i, 1)
                End If
            Else
                ' A curtain with no relay or analog assignment shows dashes in all four data
                ' columns.
                dg_table(i, 1) = "----"
                dg_table(i, 2) = "----"
                dg_table(i, 3) = "----"
                dg_table(i, 4) = "--"
            End If
        Next

    End Sub
    ''' <summary>
    ''' Left empty, so edits made in the grid are neither validated nor written back here.
    ''' </summary>
    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
#End Region

End Class
