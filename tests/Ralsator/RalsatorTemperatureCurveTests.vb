Imports System.IO
Imports Communication
Imports DalnoMex
Imports Ralsator
Imports SolnoLio
Imports Xunit

''' <summary>
''' The rules the 2.23 temperature curve (command 29, layout 5) checks as cControl2_23 opens it:
''' temperatures shown in the user's unit, the vent's range (0.5..50 °C in that unit), the alarms
''' kept around the vent, and the edit sent back in the controller's unit.
''' </summary>
<Collection("WinForms")>
Public Class RalsatorTemperatureCurveTests
    Implements IDisposable

    Private Const HOUSE As Byte = 3
    Private Const TEMPERATURE_CURVE As Integer = 29
    Private Const COL_VENT As Integer = 1
    Private Const COL_HIGH_ALARM As Integer = 3

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "ralsator29_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private ReadOnly m_objStandIn As ControllerStandIn.StandIn
    Private ReadOnly m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="3" Type="23" ProtocolVersion="2" SubType="0" BigEndian="false">
                    <Table Command="29" Size="330"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, col As Integer, dg_table As datagridTable)
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            table.ValueValidation(row, col, dg_table)
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheVentIsShownInFahrenheitKeptInItsRangeAndSentInCelsius()
        ' The grid's first row is the second record: day 1, vent 25, low 20, high 30 (°C).
        Dim bytes(329) As Byte
        BitConverter.GetBytes(CShort(1)).CopyTo(bytes, 22)
        BitConverter.GetBytes(25.0F).CopyTo(bytes, 24)
        BitConverter.GetBytes(20.0F).CopyTo(bytes, 36)
        BitConverter.GetBytes(30.0F).CopyTo(bytes, 40)
        m_objStandIn.Controllers(HOUSE).Tables(TEMPERATURE_CURVE).Bytes = bytes
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.TemperatureUnit = TempUnits.Fahrenhait
        prefs.VentMode = VentMode.STANDARD
        prefs.m_objControllerCommandsSet = <Commands><Command_29><Size>330</Size><Version>5</Version></Command_29></Commands>
        Dim table As New TemperatureCurve()
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(HOUSE, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        table.UpdateHelpArray(dg_table)

        Assert.Equal("77.0", dg_table(0, COL_VENT).ToString)
        ' 130 °F is above 50 °C: the last value comes back.
        dg_table(0, COL_VENT) = "130"
        Validate(table, 0, COL_VENT, dg_table)
        Assert.Equal("77.0", dg_table(0, COL_VENT).ToString)
        ' 95 °F is in range and above the high alarm (86 °F), which follows it.
        dg_table(0, COL_VENT) = "95"
        Validate(table, 0, COL_VENT, dg_table)
        Assert.Equal("95", dg_table(0, COL_HIGH_ALARM).ToString)

        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(HOUSE, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(HOUSE).Tables(TEMPERATURE_CURVE).Bytes
        Assert.Equal(35.0F, BitConverter.ToSingle(sent, 24), 3)
        Assert.Equal(35.0F, BitConverter.ToSingle(sent, 40), 3)
    End Sub

End Class
