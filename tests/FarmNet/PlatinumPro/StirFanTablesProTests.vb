' The test first asks for Stir Fan Program with no stir fans set up and expects a dialog message
' and no table. It then edits the controller tables held by m_objProgram and reloads the
' signature, device groups, IO map and language. Next it opens both stir-fan tables, ticks one
' program cell, sends it, and checks the byte written and the grid read back. DialogCloser gathers
' every message, so the last count check shows the second part raised none.
Imports DalnoMex
Imports FarmNet
Imports Xunit

Partial Public Class PlatinumProHouseTests

    ''' <summary>
    ''' Device / Stir Fan Levels and Stir Fan Program ask the Vent group for OK: without stir fans
    ''' the message and no table; with Stir Fan 1 and 2 on relays 2 and 3 (the StirFan group, 49,
    ''' 15 fans) both open, and a program ticked goes out and reads back.
    ''' </summary>
    <Fact>
    Public Sub TheStirFanTablesOpenInAHouseWithStirFans()
        FocusOnTheHouse()
        Dim closer As New DialogCloser
        closer.CloseDialogs()
        m_objControl.SetReferenceToRequestedControllerTable("DEVICE", "Stir Fan Program", "Stir Fan Program", New List(Of TableGridEventsHandlerDefinition))
        Assert.True(closer.Messages.Count > 0 AndAlso modGlobals.TableObj Is Nothing)
        ' Kept so the end can show that opening, sending and rereading the tables added no
        ' message.
        Dim messages As Integer = closer.Messages.Count

        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {0, &H50, &HA1, &H58, 2, 0, 0, 0, &H20, &H50, &HA1, &H58}
        ' Appended to what table 33 already holds, so existing group records stay.
        tables(33).Bytes = tables(33).Bytes.Concat(New Byte() {49, 0, 15, 0, OutputDeviceTypeIs.IS_RELAY}).ToArray()
        Dim map As New List(Of Byte)(tables(28).Bytes)
        For Each number As Integer In {0, 1}
            ' For number 1 this packs 49 in bits 0 to 7, 1 in bits 8 to 15 and the relay IO type
            ' from bit 24.
            map.AddRange(BitConverter.GetBytes(49 Or (number << 8) Or (DeviceIOType.Relay << 24)))
            ' The first short is number + 2, so the entries get relays 2 and 3.
            For Each value As Short In {CShort(number + 2), 0S, 1S, 0S}
                map.AddRange(BitConverter.GetBytes(value))
            Next
            map.AddRange({CByte(RelayCardType.MULTI_RELAY), CByte(CARD_KIND.RELAY_CARD)})
            map.AddRange(New Byte(7) {})
        Next
        tables(28).Bytes = map.ToArray()
        ' AndAlso stops at the first load that fails, and Errors() gives the assertion its
        ' message.
        Assert.True(m_objControl.GetControllerSignature(True) AndAlso m_objControl.LoadDevicesGroupDefinition() AndAlso m_objControl.LoadIOMap(), Errors())
        m_objControl.LoadControlLanguageFromCSV()
        tables(30).Bytes = New Byte(135) {}
        tables(61).Bytes = New Byte(14) {}
        tables(61).Bytes(0) = 5
        OpenedTable("Stir Fan Levels", "DEVICE")
        Dim program As DataTable = OpenedTable("Stir Fan Program", "DEVICE")
        ' Byte 0 of table 61 is 5, binary 101, which reads as True,False,True in columns 1 to 3.
        Assert.Equal("True,False,True", String.Join(",", program.Rows(0).ItemArray.Skip(1).Take(3)))
        program.Rows(0)(2) = True
        m_objProgram.SendTable(m_objControl)
        ' Ticking column 2 sets the middle bit, so 101 becomes 111, which is 7.
        Assert.Equal(7, tables(61).Bytes(0))
        Assert.Equal("True,True,True", String.Join(",", OpenedTable("Stir Fan Program", "DEVICE").Rows(0).ItemArray.Skip(1).Take(3)))
        closer.StopClosing()
        Assert.Equal(messages, closer.Messages.Count)
    End Sub

End Class
