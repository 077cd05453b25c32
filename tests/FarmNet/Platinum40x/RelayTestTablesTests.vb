Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The relay test (the Relay button's LoadRelayTest) and Installation / Relay Layout with its set
''' point, as a 2.23-family house makes them (PlatinumHouseRun: the house as clsSite makes it).
''' </summary>
<Collection("WinForms")>
Public Class RelayTestTablesTests
    Inherits PlatinumHouseRun

    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Each table the house's relay test and Relay Layout read has its size and layout in the
    ''' commands set of its version (ControllersCommands.DB), and its CopyData in that layout copies
    ''' its structure up to that size: a layout its CopyData has no copy for copies nothing. The
    ''' relay test is the house's own, also after another family's was left open. The 2.23's
    ''' command 19 is also its 3.01 temperature calibration (54 bytes), of which the relay test
    ''' takes the first 16 as its switch cards.
    ''' </summary>
    <Theory>
    <InlineData(ControllerType.Classic_Platinum_23, 3, 23)>
    <InlineData(ControllerType.Classic_Platinum_23, 4, 3)>
    <InlineData(ControllerType.Classic_Platinum_23, 4, 5)>
    <InlineData(ControllerType.Classic_Platinum_23, 4, 6)>
    <InlineData(ControllerType.Classic_Platinum_23, 4, 8)>
    <InlineData(ControllerType.Classic_Platinum_23, 4, 9)>
    <InlineData(ControllerType.Platinum3_23_AC2000Pigs, 4, 6)>
    Public Sub TheRelayTablesHaveTheSizeTheirLayoutCopies(type As ControllerType, major As Integer, minor As Integer)
        Start(type, {major, minor, 1})
        Dim leftOpen As New Ralsator.RelaysTest
        FarmNet.modGlobals.g_objRelaysTest = leftOpen
        Control.LoadRelayTest(False, False)
        FarmNet.modGlobals.ApplicationTimersClassObj.relaysTableTimer.Stop()
        Control.CloseRelayTestForm()
        Dim test As SolnoLio.cTable = CType(FarmNet.modGlobals.g_objRelaysTest, SolnoLio.cTable)
        Assert.NotSame(leftOpen, test)
        Dim tables As New List(Of SolnoLio.cTable) From {test}
        If test.RelatedObjects IsNot Nothing Then tables.AddRange(test.RelatedObjects.Cast(Of SolnoLio.cTable))

        Dim menu As String = "INSTALLATION"
        If Enumerable.Range(0, Control.NumberOfMenuItems(menu)).Any(Function(j) Control.MenuItemKey(menu, CByte(j)) = "Relay Layout") Then
            FarmNet.modGlobals.TableObj = Nothing
            Control.GetType().GetMethod("InstallMenuTables", ANY).Invoke(Control, {"Relay Layout"})
            Control.InitializeRequestedTableObject(FarmNet.modGlobals.TableObj, "Relay Layout")
            Control.GetType().GetMethod("InstallMenuTablesSetPointReference", ANY).Invoke(Control, Nothing)
            FarmNet.modGlobals.SetTableObj.InitializeTable(Field("m_objTablesConfigurator").GetValue(Control))
            tables.Add(FarmNet.modGlobals.TableObj)
            tables.Add(FarmNet.modGlobals.SetTableObj)
        End If

        Dim commands As XElement = CType(Field("m_objControllerCommandsData").GetValue(Control), XElement)
        For Each table As SolnoLio.cTable In tables.Where(Function(t) t.TableCmd > 1)
            Dim command As XElement = commands.Element("Command_" & table.TableCmd)
            Assert.True(command IsNot Nothing, table.GetType().FullName & " " & table.TableCmd & ": no size")
            Dim size As Integer = CInt(command.<Size>.Value)
            table.ConvertSettingHexStringToByteBuffer(New String("F"c, 2 * 4096))
            table.CopyData(DataDirection.DATA_TO_CONTROLLER)
            Dim copied As Integer = Array.FindLastIndex(Utilities.HexToBytes(table.ConvertTableBufferToHexString()), Function(b) b <> &HFF)
            If table.TableCmd = 19 Then
                Assert.InRange(copied, 1, size)
            Else
                Assert.True(size = copied, table.GetType().FullName & " " & table.TableCmd & " layout " & command.<Version>.Value & ": " & size & " bytes, copies " & copied)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The 4.05-4.09 relay test (81 records of 14 bytes, a relay's byte first) marks yellow the
    ''' relay whose byte holds the normally open bit, and follows the controller: read again
    ''' after each update (the relays timer), the mark moves with the bit.
    ''' </summary>
    <Fact>
    Public Sub The40xRelayTestMarksItsRelaysAndFollowsTheController()
        Start(ControllerType.Classic_Platinum_23, {4, 6, 1})
        Dim records As Byte() = Bytes(72)
        records(2 * 14) = &H8
        Control.LoadRelayTest(False, False)
        Dim marked = Function() As String
                         Dim relays As Form = CType(Field("m_frmRelaysTestLayout").GetValue(Control), Form)
                         If relays Is Nothing OrElse Not relays.Visible Then Return ""
                         Return String.Join(",", {1, 2, 3}.Select(Function(i) relays.Controls.Find("lblName" & i, True)(0).BackColor = Color.Yellow))
                     End Function
        Assert.True(RunUntil(Function() marked() = "False,True,False"), marked())
        records(2 * 14) = 0
        records(3 * 14) = &H8
        Assert.True(RunUntil(Function() marked() = "False,False,True"), marked())
        Control.CloseRelayTestForm()
    End Sub

    ''' <summary>
    ''' A relay is named by its code's name in its family's Relays enum (GetRelayLanguageString's
    ''' ToString), so no code there has a second name: ToString would show either one. The 4.06's
    ''' names that share a device's code (TRICKL, Watering_Fan, IND_LIGHT12, AIR_HEADER_2, END_FEED)
    ''' are the exception, and ToString never gives them.
    ''' </summary>
    <Theory>
    <InlineData(GetType(Ralsator.modConsts.Relays))>
    <InlineData(GetType(Controller_403_Tables.modConsts.Relays))>
    <InlineData(GetType(Controller_405_Tables.modConsts.Relays))>
    <InlineData(GetType(Controller_406_Tables.modConsts.Relays))>
    <InlineData(GetType(Controller_408_Tables.modConsts.Relays))>
    <InlineData(GetType(Controller_409_Tables.modConsts.Relays))>
    <InlineData(GetType(Belrirel.modConsts.Relays))>
    Public Sub EachRelayCodeHasOneName(relays As Type)
        Dim sharing As String() = {"TRICKL", "Watering_Fan", "IND_LIGHT12", "AIR_HEADER_2", "END_FEED"}
        Dim named = [Enum].GetNames(relays).Except(sharing).GroupBy(Function(n) Convert.ToInt32([Enum].Parse(relays, n))).Where(Function(g) g.Count() > 1)
        Assert.True(Not named.Any(), String.Join("; ", named.Select(Function(g) g.Key & ": " & String.Join(", ", g))))
        Assert.Empty([Enum].GetValues(relays).Cast(Of Object).Select(Function(code) code.ToString()).Intersect(sharing))
    End Sub

    Private Shared Function Field(name As String) As FieldInfo
        Return GetType(FarmNet.cController).Assembly.GetTypes().Select(Function(c) c.GetField(name, ANY)).First(Function(f) f IsNot Nothing)
    End Function

End Class
