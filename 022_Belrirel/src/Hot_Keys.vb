' Holds a controller's hot-key data block and shows part of it, with live readings, as a
' two-column temperature and humidity grid. HotKeys keeps the raw values in a HotKeys_Struct and
' moves them between the struct and the shared conversion buffer in one fixed field order.
' HK_TempAndHumidity gets HotKeys and four other tables through InitializeTable. It reads them in
' sequence after raising a hot-key flag, then fills fifteen rows of labels and formatted values
' from MainScreen, HotKeys, Setup and ZeroPressure. Its grid is read-only, so its update and
' validation overrides do nothing.
Option Explicit On

Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Each VBFixedArray bound is the upper index, so Silo_Status holds two bytes, Curtain 12 by 2,
''' Brood_Temp four and Min_Vent six entries. The arrays stay Nothing until Initialize runs.
''' </summary>
Structure HotKeys_Struct

    Public Min_Level_pre As Byte
    Public Max_Level_pre As Byte
    <VBFixedArray(1)> Public Silo_Status() As Byte
    <VBFixedArray(11, 1)> Public Curtain(,) As Byte
    Public Cycle_On As Short
    Public Cycle_Off As Short
    Public Low_Alarm As Short
    Public Hi_Alarm As Short
    Public circuit_breaker As Short
    Public Heat_Temp_pre As Short
    Public Tunnel_Temp_pre As Short
    Public Tunnel_Temp_On_std As Short
    Public Tunnel_Temp_Off_std As Short
    Public Natural_Temp_On_std As Short
    Public Natural_Temp_Off_std As Short
    Public Target_Humidity As Short
    <VBFixedArray(3)> Public Brood_Temp() As Short
    <VBFixedArray(5)> Public Min_Vent() As Short
    <VBFixedArray(1)> Public Bird_Ref() As UShort
    <VBFixedArray(2)> Public Bird_Avg() As UShort
    <VBFixedArray(2)> Public Bird_Last() As UShort
    <VBFixedArray(2)> Public Bird_Count() As UShort
    <VBFixedArray(1)> Public Silo_a2d() As UShort
    <VBFixedArray(1)> Public Silo_zero() As UShort
    <VBFixedArray(1)> Public Silo_weight() As UShort

    ''' <summary>
    ''' The ReDim bounds must match the VBFixedArray attributes and the indexes used in CopyData, or
    ''' CopyData will index past an array.
    ''' </summary>
    Public Sub Initialize()
        ReDim Silo_Status(1)
        ReDim Curtain(11, 1)
        ReDim Brood_Temp(3)
        ReDim Min_Vent(5)
        ReDim Bird_Ref(1)
        ReDim Bird_Avg(2)
        ReDim Bird_Last(2)
        ReDim Bird_Count(2)
        ReDim Silo_a2d(1)
        ReDim Silo_zero(1)
        ReDim Silo_weight(1)
    End Sub
End Structure


Public Class HotKeys
    Inherits cTable

    ''' <summary>
    ''' Friend so that HK_TempAndHumidity can read Brood_Temp and circuit_breaker straight from the
    ''' struct.
    ''' </summary>
    Friend hot_keys As HotKeys_Struct

    Public Sub New()
        MyBase.New()
        ' Set before Initialize; CopyData also passes this id to the error log.
        m_intTableCommandID = 120
        hot_keys.Initialize()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The same counter, starting at 1, goes to every ElementConverter call below, with the
        ' same buffer and byte order.
        Dim cnt As Integer = 1
        Try
            With hot_keys
                ' The call order fixes the field order in conv_buf, so adding, removing or moving
                ' a call shifts every field after it.
                ElementConverter(conv_buf, .Min_Level_pre, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Max_Level_pre, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_Status(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_Status(1), data_direction, cnt, IsBigEndian)
                ' Curtain goes out row by row as pairs: (0,0), (0,1), (1,0) and so on, 24 bytes in
                ' all.
                For i As Integer = 0 To 11
                    ElementConverter(conv_buf, .Curtain(i, 0), data_direction, cnt, IsBigEndian)
                    ElementConverter(conv_buf, .Curtain(i, 1), data_direction, cnt, IsBigEndian)
                Next
                ElementConverter(conv_buf, .Cycle_On, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Cycle_Off, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Low_Alarm, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Hi_Alarm, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .circuit_breaker, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Heat_Temp_pre, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Tunnel_Temp_pre, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Tunnel_Temp_On_std, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Tunnel_Temp_Off_std, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Natural_Temp_On_std, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Natural_Temp_Off_std, data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Target_Humidity, data_direction, cnt, IsBigEndian)
                For i As Integer = 0 To 3
                    ElementConverter(conv_buf, .Brood_Temp(i), data_direction, cnt, IsBigEndian)
                Next
                For i As Integer = 0 To 5
                    ElementConverter(conv_buf, .Min_Vent(i), data_direction, cnt, IsBigEndian)
                Next
                ' From here to the end every field is a UShort.
                ElementConverter(conv_buf, .Bird_Ref(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Ref(1), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Avg(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Avg(1), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Avg(2), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Last(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Last(1), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Last(2), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Count(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Count(1), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Bird_Count(2), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_a2d(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_a2d(1), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_zero(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_zero(1), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_weight(0), data_direction, cnt, IsBigEndian)
                ElementConverter(conv_buf, .Silo_weight(1), data_direction, cnt, IsBigEndian)
            End With
        Catch ex As Exception
            ' An exception stops the sequence, so fields after the failing one are not converted
            ' in this call; the error is only written to file.
            WriteErrorToFile("HotKeys", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' These overrides are left empty, so HotKeys builds no grid of its own, and this function
    ''' returns False. Its values reach the screen through HK_TempAndHumidity.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
    End Function

    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class

Public Class HK_TempAndHumidity

    Inherits cPlatinumTable

    ''' <summary>
    ''' All five are set only in InitializeTable; a table missing from RelatedObjects leaves its
    ''' field Nothing.
    ''' </summary>
    Private m_objHotKeyFlag As HotKeyFlag
    Private m_objHotKeys As HotKeys
    Private m_objMainScreen As MainScreen
    Private m_objInstallSetup As Belrirel.Setup
    Private m_objZeroPress As ZeroPressure

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = False

    End Sub

    ''' <summary>
    ''' Objects are matched by runtime type name; if two share a name, the later one wins. The name
    ''' "Setup" maps to Belrirel.Setup.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "HotKeyFlag"
                    m_objHotKeyFlag = CType(_RelatedObjects(i), HotKeyFlag)
                Case "HotKeys"
                    m_objHotKeys = CType(_RelatedObjects(i), HotKeys)
                Case "MainScreen"
                    m_objMainScreen = CType(_RelatedObjects(i), MainScreen)
                Case "Setup"
                    m_objInstallSetup = CType(_RelatedObjects(i), Setup)
                Case "ZeroPressure"
                    m_objZeroPress = CType(_RelatedObjects(i), ZeroPressure)
            End Select
        Next
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' The flag is set to 1 before the flag table is read, copied from the master and
        ' transmitted back.
        m_objHotKeyFlag.flag = 1
        If Not m_objHotKeyFlag.ReadData(Primary, offset) Then Return False
        m_objHotKeyFlag.CopyData(DataDirection.FromMaster)
        ' The flag goes out with offset 0 whatever offset was passed in; the table reads that
        ' follow use the given offset.
        If Not m_objHotKeyFlag.TransmitData(Primary, 0) Then Return False
        ' The tables are read in this order, and the first failed read returns False without
        ' reading the rest.
        If Not m_objHotKeys.ReadData(Primary, offset) Then Return False
        If Not m_objInstallSetup.ReadData(Primary, offset) Then Return False
        If Not m_objZeroPress.ReadData(Primary, offset) Then Return False
        If Not m_objMainScreen.ReadData(Primary, offset) Then Return False
        ' This returns True only when every table read and the flag transmit succeed.
        Return True
      End Function

    ''' <summary>
    ''' Forwards the same direction to the four data tables; HotKeyFlag is not copied here, since
    ''' ReadData copies it itself.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        m_objHotKeys.CopyData(data_direction)
        m_objMainScreen.CopyData(data_direction)
        m_objInstallSetup.CopyData(data_direction)
        m_objZeroPress.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Only the value column is centred, and the whole grid is read-only.
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Row i has its label in column 0 and its value in column 1. Rows 2, 5 and 11 get only a
        ' label here.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 15
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Any exception is swallowed, so rows after the failing one keep whatever they held
        ' before.
        Try
            For i As Integer = 0 To m_intTableTotalRows - 1
                ' Labels come from keys ending in the row index; for example, row 3 uses
                ' "PPE_HK_Temp_And_Hum3".
                dg_table(i, 0) = Language.Item("PPE_HK_Temp_And_Hum" & i)
            Next

            dg_table(0, 1) = m_objMainScreen.TempToView_Int(m_objMainScreen.v.Avg_Temp)
            ' A raw value of 10000 is shown as "----" instead of being converted; the same check
            ' applies to the tunnel and wind chill rows.
            If m_objMainScreen.v.OutTemp = 10000 Then
                dg_table(1, 1) = "----"
            Else
                dg_table(1, 1) = m_objMainScreen.TempToView_Int(m_objMainScreen.v.OutTemp)
            End If

            If m_objMainScreen.v.Tunnel_Temp = 10000 Then
                dg_table(3, 1) = "----"

            Else
                dg_table(3, 1) = m_objMainScreen.TempToView_Int(m_objMainScreen.v.Tunnel_Temp)
            End If
            If m_objMainScreen.v.Wind_Child_temp = 10000 Then
                dg_table(4, 1) = "----"
            Else
                dg_table(4, 1) = m_objMainScreen.TempToView_Int(m_objMainScreen.v.Wind_Child_temp)
            End If
            ' Rows 6 to 9 are filled with "----" first, so zones that are not in use keep the
            ' dash.
            For i As Integer = 6 To 9
                dg_table(i, 1) = "----"
            Next

            ' With GrowingZones = 2, rows 6 and 7 show Brood_Temp(0) and Brood_Temp(1), and rows 8
            ' and 9 stay "----". Brood_Temp has four entries.
            For i As Integer = 0 To m_objInstallSetup.GrowingZones - 1
                dg_table(i + 6, 1) = m_objMainScreen.TempToView_Int(m_objHotKeys.hot_keys.Brood_Temp(i))
            Next

            ' circuit_breaker uses -10000 as its no-value mark, not the 10000 used by the
            ' MainScreen temperatures.
            If m_objHotKeys.hot_keys.circuit_breaker = -10000 Then
                dg_table(10, 1) = "----"

            Else
                dg_table(10, 1) = m_objMainScreen.TempToView_Int(m_objHotKeys.hot_keys.circuit_breaker)
            End If
            ' Humidity is kept in tenths: -10 shows "----", and 523 shows "52.3".
            If m_objMainScreen.v.Hum_Sensors(0) = -10 Then
                dg_table(12, 1) = "----"
            Else
                dg_table(12, 1) = String.Format("{0:0.0}", m_objMainScreen.v.Hum_Sensors(0) / 10)
            End If

            If m_objMainScreen.v.Hum_Sensors(1) = -10 Then
                dg_table(13, 1) = "----"
            Else
                dg_table(13, 1) = String.Format("{0:0.0}", m_objMainScreen.v.Hum_Sensors(1) / 10)
            End If

            ' An inactive pressure port shows "- - -", which is not the "----" used elsewhere.
            If _PressureUnit = DalnoMex.PressureUnits.notAnActivePort Then
                dg_table(14, 1) = "- - -"
            Else
                ' MainScreen takes Setup's pressure unit before converting, so the reading is
                ' formatted in the configured unit, offset by the ZeroPressure zero.
                m_objMainScreen.PressureUnit = m_objInstallSetup.PressureUnit
                dg_table(14, 1) = m_objMainScreen.Pressure_Convert(m_objMainScreen.v.Pressure, m_objZeroPress.Zero_Pressure, 2.0)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Left empty because the grid is read-only, so there is nothing to write back or validate.
    ''' </summary>
    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

End Class
