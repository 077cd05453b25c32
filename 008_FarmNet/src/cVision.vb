Imports System.IO
Imports DalnoMex

''' <summary>
''' The link to the "Vision" house display program, which runs beside FarmNet and shares the
''' folder modConsts.VisionFolder with it. Vision itself is not part of this repository; this
''' class keeps the plain file exchange the program's calls imply:
''' Farm.txt (written here): the farm name, then one "house number TAB house name" line a house;
''' Controller.txt (written by Vision): the number of the house Vision shows, 0 or missing for none;
''' Data.txt (written here): the shown house's items (VISION_ITEMS / AC_VISION_ITEMS), one
''' "index TAB value" line each, filled by the house's controller (UpdateVision).
''' </summary>
Public Class cVision

    Private ReadOnly m_dictItems As New SortedDictionary(Of Integer, Object)

    Public CurrentControllNum As Integer
    Public CurrentFarmName As String = ""

    ''' <summary>
    ''' The value of one item of the shown house.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As Object
        Get
            Dim objValue As Object = Nothing
            m_dictItems.TryGetValue(index, objValue)
            Return objValue
        End Get
        Set(value As Object)
            m_dictItems(index) = value
        End Set
    End Property

    ''' <summary>
    ''' The on/off state of a relay item; kept with the other items.
    ''' </summary>
    Public Property Status(ByVal index As Integer) As Object
        Get
            Return Item(index)
        End Get
        Set(value As Object)
            Item(index) = value
        End Set
    End Property

    Public Sub Set_Value(ByVal index As Integer, ByVal value As Object)
        Item(index) = value
    End Sub

    Public Sub Init_Items_Values()
        m_dictItems.Clear()
    End Sub

    Public Function CheckIfVisionInstalled() As Boolean
        If Directory.Exists(VisionFolder) Then Return True
        MessageBox.Show("The ""Vision"" utility is not installed (" & VisionFolder & ").", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False
    End Function

    Public Sub SaveFarmNameAndControllers(ByVal FarmName As String)
        Dim listLines As New List(Of String) From {FarmName}
        If mySite IsNot Nothing Then
            For Each controller As cController In mySite.controllers_list
                listLines.Add(controller.ControlNumber & vbTab & controller.NameItem)
            Next
        End If
        Try
            File.WriteAllLines(VisionFolder & "Farm.txt", listLines)
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVision", "SaveFarmNameAndControllers", 0, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The house Vision shows now; 0 when it shows none.
    ''' </summary>
    Public Function ReadControllerNumber() As Byte
        Dim byteNumber As Byte = 0
        Try
            If File.Exists(VisionFolder & "Controller.txt") Then Byte.TryParse(File.ReadAllText(VisionFolder & "Controller.txt").Trim, byteNumber)
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVision", "ReadControllerNumber", 0, 0, ex.ToString)
        End Try
        Return byteNumber
    End Function

    ''' <summary>
    ''' Follows the house Vision switched to; the items of the former house are dropped.
    ''' </summary>
    Public Sub CheckIfControllerChanged()
        Dim byteNumber As Byte = ReadControllerNumber()
        If byteNumber <> 0 AndAlso byteNumber <> CurrentControllNum Then
            CurrentControllNum = byteNumber
            Init_Items_Values()
        End If
    End Sub

    Public Sub UpdateDataFile()
        Dim listLines As New List(Of String)
        For Each objItem As KeyValuePair(Of Integer, Object) In m_dictItems
            listLines.Add(objItem.Key & vbTab & CStr(objItem.Value))
        Next
        Try
            File.WriteAllLines(VisionFolder & "Data.txt", listLines)
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVision", "UpdateDataFile", CurrentControllNum, 0, ex.ToString)
        End Try
    End Sub

    Public Sub OpenVisionSetup()
        Dim frmSetup As New frmVisionSetup
        frmSetup.ShowDialog()
    End Sub

End Class
