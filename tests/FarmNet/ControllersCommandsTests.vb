Imports System.IO
Imports DalnoMex
Imports Xunit

''' <summary>
''' DB\ControllersCommands.DB, shipped beside FarmNet.exe, read as the site reads it when a
''' controller is found (LoadControllerCommandsData) and as the controller gives its tables their
''' size and version (GetTableSizeAndVersion).
''' </summary>
Public Class ControllersCommandsTests

    <Fact>
    Public Sub ShippedFileGivesTheRfs6TablesTheirSizeAndVersion()
        Dim strOldFolder As String = modConsts.DBFolder
        modConsts.DBFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB") & Path.DirectorySeparatorChar
        Try
            Dim root As New XElement("CommandsSet")
            Utilities.GetControllerCommandsData(root, ControllerType.RFS6Controller, 5, 2, 0, 0)
            Dim version As Byte, size As Short
            Utilities.GetCommandData(21, version, size, root)
            Assert.Equal({42S, 1S}, {size, CShort(version)})
            Utilities.GetCommandData(9, version, size, root)
            Assert.Equal({120S, 2S}, {size, CShort(version)})
        Finally
            modConsts.DBFolder = strOldFolder
        End Try
    End Sub

    ''' <summary>
    ''' The section is found under the type's name as the site holds it (Platinum3_082_AC2000CO2 is PLATINUM_2_82,
    ''' Classic_Platinum_23 is PlatinumPlus, PLATINUM_PRO is HighLayerPlatinum), and a firmware takes the newest version not above it.
    ''' </summary>
    <Fact>
    Public Sub ShippedFileGivesThe282Ac2000And40xTheirTables()
        Dim strOldFolder As String = modConsts.DBFolder
        modConsts.DBFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB") & Path.DirectorySeparatorChar
        Try
            Dim version As Byte, size As Short
            For Each found In {New Object() {ControllerType.Platinum3_082_AC2000CO2, 2, 82, 5, 126, 164S, 6S},
                               New Object() {ControllerType.AC2000Breeder, 8, 10, 0, 18, 31S, 4S},
                               New Object() {ControllerType.Classic_Platinum_23, 4, 7, 1, 121, 220S, 11S},
                               New Object() {ControllerType.Classic_Platinum_23, 4, 5, 3, 105, 24S, 5S},
                               New Object() {ControllerType.Classic_Platinum_23, 2, 23, 17, 122, 22S, 1S},
                               New Object() {ControllerType.PLATINUM_PRO, 5, 10, 2, 121, 76S, 5S}}
                Dim root As New XElement("CommandsSet")
                Utilities.GetControllerCommandsData(root, CType(found(0), ControllerType), CShort(found(1)), CShort(found(2)), CShort(found(3)), -1)
                size = 0
                Utilities.GetCommandData(CByte(found(4)), version, size, root)
                Assert.Equal({CShort(found(5)), CShort(found(6))}, {size, CShort(version)})
            Next
        Finally
            modConsts.DBFolder = strOldFolder
        End Try
    End Sub

    ''' <summary>
    ''' A Pro whose memory version the file doesn't list yet takes the newest set below it (Version_26).
    ''' </summary>
    <Fact>
    Public Sub ShippedFileGivesANewerProMemoryVersionTheSetBelowIt()
        Dim strOldFolder As String = modConsts.DBFolder
        modConsts.DBFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB") & Path.DirectorySeparatorChar
        Try
            Dim root As New XElement("CommandsSet")
            Utilities.GetControllerCommandsData(root, ControllerType.PLATINUM_PLUS_PRO_PRECISION, 5, 10, 2, 27)
            Dim version As Byte, size As Short
            Utilities.GetCommandData(29, version, size, root)
            Assert.Equal({544S, 1S}, {size, CShort(version)})
        Finally
            modConsts.DBFolder = strOldFolder
        End Try
    End Sub

End Class
