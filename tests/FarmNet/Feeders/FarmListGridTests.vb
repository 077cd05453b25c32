Imports System.IO
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The internet farm list (frmConnectInternet) a farm of these houses is reached from.
''' </summary>
<Collection("WinForms")>
Public Class FarmListGridTests

    ''' <summary>
    ''' The list reloaded after an add, edit or delete keeps the columns Set_Grid names (IP Address,
    ''' Farm Name, Port #; the record ID hidden). The list is not shown: Mono's grid makes its
    ''' columns again when its window is made.
    ''' </summary>
    <Fact>
    Public Sub TheReloadedFarmListKeepsItsColumnNames()
        Using program As New ProgramWindow("<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><comm_set><conn_type>Internet</conn_type></comm_set>" &
            "<Preferences_set><comm_set><internet_comm_params><DirectInternetConnection>true</DirectInternetConnection><DirectInternetConnectionActive>true</DirectInternetConnectionActive></internet_comm_params></comm_set></Preferences_set></Config>")
            File.WriteAllText(modConsts.DBFolder & "FarmList.DB", "<NewDataSet><DirectInternetList><RecordID>1</RecordID><Farm_Name>North Farm</Farm_Name>" &
                              "<DirectIP>127.0.0.1</DirectIP><DirectPort>5001</DirectPort><NewRowIndicator>False</NewRowIndicator></DirectInternetList></NewDataSet>")
            FarmNet.modGlobals.g_objFarmListDBManager.LoadDB()
            Using list As Form = CType(Activator.CreateInstance(ProgramWindow.ProgramType("frmConnectInternet")), Form)
                list.GetType().GetMethod("reload_grid", ProgramWindow.FLAGS).Invoke(list, Nothing)
                Dim grid As DataGridView = ProgramWindow.Find(Of DataGridView)(list, "FarmListGrid")
                Assert.Equal({"IP Address", "Farm Name", "Port #"}, grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToArray())
                Assert.Equal("North Farm", CStr(grid.Rows(0).Cells(1).Value))
            End Using
        End Using
    End Sub

End Class
