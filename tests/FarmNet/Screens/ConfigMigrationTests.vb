' Each test writes a Config.xml into its own temporary folder and points modConsts.SettingFolder
' at it. It then calls ProgramWindow.Restart, which reads that file and, for older layouts, writes
' it back in the current form. The assertions check the saved XML, the config that Restart
' returns, or modGlobals.config_set. SettingFolder must be set before Restart, because Restart
' reads from it. The Collection attribute puts the class in xUnit's "WinForms" collection, whose
' tests do not run in parallel with each other.
Imports System.IO
Imports DalnoMex
Imports Xunit

''' <summary>
''' The steps with which modMain.LoadApplicationConfig_Set brings a Config.xml of an older version
''' up to date before reading it.
''' </summary>
<Collection("WinForms")>
Public Class ConfigMigrationTests

    <Fact>
    Public Sub AnOlderConfigIsBroughtUpToDate()
        ' The "N" format gives 32 hex digits with no hyphens, so every run gets a new folder. The
        ' trailing backslash is needed because file paths are built by plain concatenation.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "farmnet_cfg_" & Guid.NewGuid().ToString("N")) & "\"
        modConsts.SettingFolder = folder
        Directory.CreateDirectory(folder)
        ' 4.04: control_set moves to the end; 4.09: the farm name; the old serial house mask (5:
        ' houses 1 and 3); 4.15: the collect resolution as a number; 4.21: the selected houses and
        ' tables of the old collect set.
        File.WriteAllText(folder & "Config.xml",
            <Config>
                <control_set><search_image_settings><controllers_image_settings>
                    <comm_type_image_setting>Serial</comm_type_image_setting>
                    <num_of_controllers>2</num_of_controllers><exist_controllers>5</exist_controllers>
                </controllers_image_settings></search_image_settings></control_set>
                <global_set><CurrentFarmName>Old Farm</CurrentFarmName><languageIndex>ENGLISH</languageIndex></global_set>
                <main_screen_set><CollectResolution>3</CollectResolution></main_screen_set>
                <NewCollect_Set><SitesCollectSet><SiteCollectSet>
                    <FarmName>North</FarmName><HouseSelectedForCollect>true</HouseSelectedForCollect>
                    <CollectPreferences><Seperator>;</Seperator><CollectToAscii>false</CollectToAscii><CollectToExcel>true</CollectToExcel>
                        <CollectDir>Collect</CollectDir><SelectedUploadMethod>Email</SelectedUploadMethod></CollectPreferences>
                    <HouseCollectSet>
                        <HouseCollectSet><HouseSelectedForCollect>true</HouseSelectedForCollect><HouseData><ControllerID>1</ControllerID></HouseData>
                            <Tables><TableName>Daily History</TableName></Tables></HouseCollectSet>
                        <HouseCollectSet><HouseSelectedForCollect>false</HouseSelectedForCollect><HouseData><ControllerID>2</ControllerID></HouseData>
                            <Tables><TableName>Alarm History</TableName></Tables></HouseCollectSet>
                    </HouseCollectSet>
                </SiteCollectSet></SitesCollectSet></NewCollect_Set>
            </Config>.ToString())

        ' Restart does the migration and saves the file. The assertions below read both the saved
        ' file and the live config.
        ProgramWindow.Restart()

        Dim saved As XElement = XElement.Load(folder & "Config.xml")
        ' The order is checked as well as the names: control_set now comes after main_screen_set,
        ' and NewCollect_Set has been replaced by CollectSetting.
        Assert.Equal({"global_set", "main_screen_set", "control_set", "CollectSetting"}, saved.Elements().Select(Function(x) x.Name.LocalName))
        ' The stored number 3 has been written back as the enum name.
        Assert.Equal("Ten_Minutes", saved.<main_screen_set>.<CollectResolution>.Value)
        Assert.Equal(COLLECT_RESULOTION.Ten_Minutes, FarmNet.modGlobals.config_set.main_screen_set.CollectResolution)
        ' The old mask has become a list of house IDs, in ascending order.
        Assert.Equal(New Byte() {1, 3}, FarmNet.modGlobals.config_set.SiteHousesImageForLocalConnection_Set.HousesIDs.ToArray())
        With FarmNet.modGlobals.config_set.CollectSetting
            ' House 2 was stored with HouseSelectedForCollect false, so only controller 1 is
            ' returned.
            Assert.Equal({1}, .GetHousesMarkedForCollect("North"))
            Assert.Equal({"Daily History"}, .GetHouseTablesMarkedForCollect("North", 1))
            ' The farm's CollectPreferences carried over with the farm name as the key.
            Assert.Equal("Email", .FarmCollectPreferences("North").SelectedUploadMethod)
        End With
        ' The loaded file is kept as the archive copy, the one read when Config.xml does not parse.
        File.WriteAllText(folder & "Config.xml", "<Config><global_set>")
        ' Ten_Minutes appears only in the migrated form, so this value shows the fallback read the
        ' copy saved by the first Restart.
        Assert.Equal(COLLECT_RESULOTION.Ten_Minutes, ProgramWindow.Restart().main_screen_set.CollectResolution)
        ' Recursive delete, so the archive copy goes as well. A failed assertion above leaves the
        ' folder behind.
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' A farm name with a letter outside ASCII keeps its collect setting through the move to
    ''' CollectSetting (it came out with question marks in its place).
    ''' </summary>
    <Fact>
    Public Sub AFarmNameOutsideASCIIKeepsItsCollectSetting()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "farmnet_cfg_" & Guid.NewGuid().ToString("N")) & "\"
        modConsts.SettingFolder = folder
        Directory.CreateDirectory(folder)
        ' File.WriteAllText with no encoding writes UTF-8, so the ø is stored as a multi-byte
        ' sequence.
        File.WriteAllText(folder & "Config.xml",
            <Config>
                <global_set><CurrentFarmName/></global_set>
                <main_screen_set><CollectResolution>Ten_Minutes</CollectResolution></main_screen_set>
                <NewCollect_Set><SitesCollectSet><SiteCollectSet>
                    <FarmName>Nørd</FarmName><HouseSelectedForCollect>true</HouseSelectedForCollect>
                    <CollectPreferences><Seperator>;</Seperator><CollectToAscii>false</CollectToAscii><CollectToExcel>true</CollectToExcel>
                        <CollectDir>Collect</CollectDir><SelectedUploadMethod>Email</SelectedUploadMethod></CollectPreferences>
                    <HouseCollectSet><HouseCollectSet><HouseSelectedForCollect>true</HouseSelectedForCollect><HouseData><ControllerID>1</ControllerID></HouseData>
                        <Tables><TableName>Daily History</TableName></Tables></HouseCollectSet></HouseCollectSet>
                </SiteCollectSet></SitesCollectSet></NewCollect_Set>
            </Config>.ToString())

        ' The lookup uses the exact name with ø, so a name altered during migration would find no
        ' houses.
        Assert.Equal({1}, ProgramWindow.Restart().CollectSetting.GetHousesMarkedForCollect("Nørd"))
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' A farm whose houses were all taken off is stored with an empty name; the farm after it keeps
    ''' its collect preferences when Config.xml is read.
    ''' </summary>
    <Fact>
    Public Sub AFarmAfterAnEmptiedOneKeepsItsCollectPreferences()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "farmnet_cfg_" & Guid.NewGuid().ToString("N")) & "\"
        modConsts.SettingFolder = folder
        Directory.CreateDirectory(folder)
        ' FarmsNames lists South first, while the first FarmCollectDefinition has an empty
        ' FarmName. This is the emptied farm whose position comes before North.
        File.WriteAllText(folder & "Config.xml",
            <Config>
                <CollectSetting>
                    <FarmsNames><string>South</string><string>North</string></FarmsNames>
                    <FarmsCollectSetting>
                        <FarmCollectDefinition><FarmName/></FarmCollectDefinition>
                        <FarmCollectDefinition><FarmName>North</FarmName>
                            <CollectPreferences><SelectedUploadMethod>Email</SelectedUploadMethod><Seperator>;</Seperator><CollectToAscii>false</CollectToAscii>
                                <CollectToExcel>true</CollectToExcel><CollectDir>Collect</CollectDir></CollectPreferences></FarmCollectDefinition>
                    </FarmsCollectSetting>
                </CollectSetting>
            </Config>.ToString())

        ' North's preferences must still be found by name, even though an entry with no name comes
        ' before it.
        Assert.Equal("Email", ProgramWindow.Restart().CollectSetting.FarmCollectPreferences("North").SelectedUploadMethod)
        Directory.Delete(folder, True)
    End Sub

End Class
