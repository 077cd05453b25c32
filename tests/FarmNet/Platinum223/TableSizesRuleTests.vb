Imports System.Reflection
Imports System.Text
Imports DalnoMex
Imports Xunit

''' <summary>
''' A rule over DB\ControllersCommands.DB for the 2.23 family: every table a house's Setting menus
''' and hot keys open (MenuTablesWalk, here with two analog input cards; each table as the walk
''' first opens it) copies its data, in the layout the DB gives it, from the bytes of the size it
''' reads (the DB's) without running past them: it throws no read out of that buffer, and what it
''' holds after reading is the same when the buffer goes on with more bytes (a table that catches
''' such a read shows its rest as zeros).
''' </summary>
<Collection("WinForms")>
Public Class TableSizesRuleTests
    Inherits PlatinumHouseRun

    Private Shared ReadOnly Buffer As FieldInfo = GetType(SolnoLio.cTable).GetField("conv_buf", BindingFlags.Instance Or BindingFlags.NonPublic)

    <Theory>
    <InlineData(23, 3, 23)>
    <InlineData(23, 4, 3)>
    <InlineData(23, 4, 5)>
    <InlineData(23, 4, 6)>
    <InlineData(23, 4, 8)>
    <InlineData(23, 4, 9)>
    <InlineData(46, 4, 6)>
    Public Sub EveryTableReadsWithinItsSize(type As Integer, major As Integer, minor As Integer)
        Start(If(type = 46, ControllerType.Platinum3_23_AC2000Pigs, ControllerType.Classic_Platinum_23), {major, minor, 1})
        Dim configurator As Object = MenuTablesWalk.Field("m_objTablesConfigurator").GetValue(Control)
        For Each cards As FieldInfo In configurator.GetType().GetFields().Where(Function(f) f.Name = "NofAnalogInputCards")
            cards.SetValue(configurator, 2)
        Next
        Dim hotKeys As List(Of Byte) = CType(MenuTablesWalk.Field("m_listStrHotHeysCaptionKeys").GetValue(Control), SortedList(Of Integer, String)).Keys.Select(Function(k) CByte(k)).ToList()
        Dim past As New SortedSet(Of String)
        Dim judged As New HashSet(Of String)
        MenuTablesWalk.ForEachTable(Control, hotKeys, Sub(item, table, again)
                                                         Dim size As Integer = table.TableSize
                                                         If size <= 0 OrElse Not judged.Add(table.GetType().FullName & table.TableCmd) Then Return
                                                         Dim more(size * 2 + 64) As Byte
                                                         For i As Integer = size + 1 To more.Length - 1
                                                             more(i) = &H5A
                                                         Next
                                                         Dim read As String = Holds(table, New Byte(size) {})
                                                         If read Is Nothing OrElse (Holds(again(), more) <> read AndAlso Holds(again(), New Byte(size) {}) = read) Then
                                                             past.Add(item & ": " & table.GetType().FullName & " " & table.TableCmd & " (" & size & " bytes)")
                                                         End If
                                                     End Sub)
        Assert.True(past.Count = 0, "tables reading past their size: " & String.Join(Environment.NewLine, past))
    End Sub

    ''' <summary>What the table holds after reading the buffer (Nothing when the read throws).</summary>
    Private Shared Function Holds(table As SolnoLio.cTable, bytes As Byte()) As String
        Buffer.SetValue(table, bytes)
        Try
            table.CopyData(DataDirection.FromController)
        Catch ex As Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException
            Return Nothing
        Catch ex As Exception
        End Try
        Dim text As New StringBuilder
        Dump(table, text, True)
        Return text.ToString()
    End Function

    ''' <summary>The values a table or structure holds: its numbers, texts, arrays, lists and structures.</summary>
    Private Shared Sub Dump(value As Object, text As StringBuilder, Optional top As Boolean = False)
        If value Is Nothing Then Return
        Dim valueType As Type = value.GetType()
        If valueType.IsPrimitive OrElse valueType.IsEnum OrElse TypeOf value Is String Then
            text.Append(value).Append(";"c)
        ElseIf TypeOf value Is Collections.IEnumerable AndAlso (valueType.IsArray OrElse valueType.IsGenericType) Then
            For Each item As Object In CType(value, Collections.IEnumerable)
                Dump(item, text)
            Next
        ElseIf valueType.IsValueType OrElse top Then
            While valueType IsNot Nothing
                For Each member As FieldInfo In valueType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    If member.Name <> "conv_buf" AndAlso member.Name <> "m_enumTableVersion" Then Dump(member.GetValue(value), text)
                Next
                valueType = valueType.BaseType
            End While
        End If
    End Sub

End Class
