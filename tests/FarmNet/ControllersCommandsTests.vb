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

End Class
