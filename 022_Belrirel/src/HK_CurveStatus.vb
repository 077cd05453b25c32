Imports System.Collections.Generic
Imports SolnoLio.cTable
Imports DalnoMex
''' <summary>
''' Read-only summary screen: UpdateStruct and ValueValidation are empty, so edits are never written
''' back or checked.
''' </summary>
Public Class HK_CurveStatus
    Inherits cTable


    Sub New()
        ' This screen has no column header row.
        _ShowColumnsHeader = False
    End Sub
#Region "private members"
    Private m_objHotKeyflag As HotKeyFlag

    Private m_objHotKeys As HotKeys
    Private m_objInstallSetup As Setup
    Private m_objMainScreen As MainScreen
    Private m_objZeroPressure As ZeroPressure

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
        ' Objects are matched by their runtime type name. An object whose type name differs, such
        ' as a subclass, is skipped, and its field stays Nothing until ReadData uses it.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name
                Case "HotKeyFlag"
                    m_objHotKeyflag = _RelatedObjects.Item(i)
                Case "HotKeys"
                    m_objHotKeys = _RelatedObjects.Item(i)
                Case "Setup"
                    m_objInstallSetup = _RelatedObjects.Item(i)
                Case "MainScreen"
                    m_objMainScreen = _RelatedObjects.Item(i)
                Case "ZeroPressure"
                    m_objZeroPressure = _RelatedObjects.Item(i)
            End Select
        Next i
    End Sub


    ''' <summary>
    ''' read data from controller.
    ''' here hot key flag should be set new then read.
    ''' doesn't call copy data. will be called externally by the form
    ''' </summary>
    ''' <param name="Primary"></param>
    ''' <param name="offset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean

        ' The flag is set to Curve_Setup, read, copied into its struct and transmitted before the
        ' other reads, so those reads follow the controller receiving this layout.
        m_objHotKeyflag.flag = HotKeyLayout.Curve_Setup
        If Not m_objHotKeyflag.ReadData(Primary, offset) Then Return False
        m_objHotKeyflag.CopyData(DataDirection.StructTable)
        m_objHotKeyflag.TransmitData(Primary)

        If Not m_objHotKeys.ReadData(Primary, offset) Then Return False
        If Not m_objInstallSetup.ReadData(Primary, offset) Then Return False
        If Not m_objZeroPressure.ReadData(Primary, offset) Then Return False
        If Not m_objMainScreen.ReadData(Primary, offset) Then Return False

        ' Returns False as soon as any read fails, so callers can detect a failed read from this
        ' result.
        Return True
    End Function
    ''' <summary>
    ''' copy data from struct to variables. will be called externally by the form
    ''' </summary>
    ''' <param name="data_direction"></param>
    ''' <remarks></remarks>
    Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' The hot key flag is not copied here, because ReadData already copied it before
        ' transmitting.
        m_objHotKeys.CopyData(data_direction)
        m_objInstallSetup.CopyData(data_direction)
        m_objMainScreen.CopyData(data_direction)
        m_objZeroPressure.CopyData(data_direction)

    End Sub
    ''' <summary>
    ''' prepare datagrid view to display
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    ''' <summary>
    ''' set the number of rows and cols in a table
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()

        ' Must match the rows written in ConvertDataFromStructureToDataTable: 5 temperatures,
        ' blank, pressure, blank, min, max, blank, cycle on, cycle off = 13.
        m_intTableTotalRows = 13
        ' Version 7 adds the CO2 row, making 14.
        If m_objMainScreen.Table_Version = 7 Then
            m_intTableTotalRows += 1
        End If
        m_intTableTotalColumns = 2
    End Sub

    ''' <summary>
    ''' copy data into datagridtable
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        '-------------------------------------------
        ' set the current displayed press/temp unit
        '-------------------------------------------
        m_objMainScreen.PressureUnit = _PressureUnit
        ' Starts at 0. Each label and its value share a row, and the value write is the one that
        ' moves row on.
        Dim row As Integer
        '------------------------------
        ' hold temp
        '---------------------------

        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_TargetTemperature")
        dg_table(utilities.increase(row), 1) = m_objMainScreen.TempToView_Int(m_objMainScreen.v.Set_Temp)
        '------------------------------
        ' Heat temp
        '---------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_HeatTemperature")
        dg_table(utilities.increase(row), 1) = m_objMainScreen.TempToView_Int(m_objHotKeys.hot_keys.Heat_Temp_pre)
        '------------------------------
        ' Tunnel temp
        '---------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_TunnelTemperature")
        dg_table(utilities.increase(row), 1) = m_objMainScreen.TempToView_Int(m_objHotKeys.hot_keys.Tunnel_Temp_pre)
        '------------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_LowAlarmTemperature")
        dg_table(utilities.increase(row), 1) = m_objMainScreen.TempToView_Int(m_objHotKeys.hot_keys.Low_Alarm)
        '------------------------------
        ' Hi Alarm temp
        '---------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_HighAlarmTemperature")
        dg_table(utilities.increase(row), 1) = m_objMainScreen.TempToView_Int(m_objHotKeys.hot_keys.Hi_Alarm)
        '------------------------------
        ' CO2
        '---------------------------
        If m_objMainScreen.Table_Version = 7 Then
            dg_table(row, 0) = Language.Item("HotKeyCurveStatus_CO2Level")
            ' A CO2 value of -1 is shown as dashes instead of a number.
            If m_objMainScreen.v.CO2 = -1 Then
                dg_table(utilities.increase(row), 1) = "----"
            Else
                dg_table(utilities.increase(row), 1) = m_objMainScreen.v.CO2
            End If
        End If
        '------------------------------
        'empy row
        '------------------------------
        dg_table(row, 0) = ""
        dg_table(utilities.increase(row), 1) = ""
        '------------------------------
        ' tareget pressure
        '------------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_TargetStaticPressure")

        ' This overrides the unit assigned from _PressureUnit at the top of the method. From here
        ' on, the installation setup's unit decides both the dash check and the conversion.
        m_objMainScreen.PressureUnit = m_objInstallSetup.PressureUnit()
        If m_objMainScreen.PressureUnit = PressureUnits.No_Pressure Then
            dg_table(utilities.increase(row), 1) = "----"
        Else
            ' The target pressure is converted against the zero pressure reading, so ZeroPressure
            ' must be read and copied before this runs.
            dg_table(utilities.increase(row), 1) = m_objMainScreen.Pressure_Convert(m_objMainScreen.v.target_Pressure, m_objZeroPressure.Zero_Pressure, 2)
        End If
        '------------------------------
        'empy row
        '------------------------------
        dg_table(row, 0) = ""
        dg_table(utilities.increase(row), 1) = ""
        '------------------------------
        ' hk level min
        '---------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_MinLevel")
        dg_table(utilities.increase(row), 1) = m_objHotKeys.hot_keys.Min_Level_pre
        '------------------------------
        ' hk level max
        '---------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_MaxLevel")
        dg_table(utilities.increase(row), 1) = m_objHotKeys.hot_keys.Max_Level_pre
        '------------------------------
        'empy row
        '------------------------------
        dg_table(row, 0) = ""
        dg_table(utilities.increase(row), 1) = ""
        '-------------------------------
        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_CurrentCycleOn")
        dg_table(utilities.increase(row), 1) = m_objHotKeys.hot_keys.Cycle_On

        dg_table(row, 0) = Language.Item("HotKeyCurveStatus_CurrentCycleOff")
        dg_table(utilities.increase(row), 1) = m_objHotKeys.hot_keys.Cycle_Off

    End Sub

    ''' <summary>
    ''' update struct from datagridview
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <param name="AbortTransmit"></param>
    ''' <remarks></remarks>
    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
#End Region


End Class
