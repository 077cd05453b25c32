''' <summary>
''' History of the mixed scales (female and male of two scales, and their average), keyed by
''' Mixed_Devices, as ScaleSexed_History keeps the sexed ones. Copies of this structure share the
''' same lists and buffers, because those fields are references.
''' </summary>
Friend Structure ScaleMixed_History
    Private scaleData As ScaleMixedHistoryData

    Public Sub init()
        scaleData.init()
    End Sub

    Public Sub AddItem(ByVal item As ScaleHistory_Struct, ByVal target_device_list As Mixed_Devices)

        Select Case target_device_list
            Case Mixed_Devices.Female_1
                scaleData.Female_1_Data.Add(item)
            Case Mixed_Devices.Male_1
                scaleData.Male_1_Data.Add(item)
            Case Mixed_Devices.Female_2
                scaleData.Female_2_Data.Add(item)
            Case Mixed_Devices.Male_2
                scaleData.Male_2_Data.Add(item)
            Case Mixed_Devices.Average
                scaleData.Common_Data.Add(item)
        End Select

    End Sub

    ''' <summary>
    ''' Items are read late-bound from Object, and each field is converted to the struct's type. An
    ''' index outside the list throws.
    ''' </summary>
    Public Sub GetItem(ByVal index As Integer, ByRef item As ScaleHistory_Struct,
                              ByVal src_device_list As Mixed_Devices)
        Dim list As List(Of Object) = DeviceList(src_device_list)

        item.C_V = CByte(list(index).C_V)
        item.Unif = CByte(list(index).Unif)
        item.Count = CShort(list(index).Count)
        item.S_D = CShort(list(index).S_D)
        item.Weight = CSng(list(index).Weight)

    End Sub

    Public Function GetNumberOfItemsInList(ByVal requested_list As Mixed_Devices) As Integer
        Return DeviceList(requested_list).Count
    End Function

    Private Function DeviceList(ByVal device As Mixed_Devices) As List(Of Object)
        Select Case device
            Case Mixed_Devices.Female_1
                Return scaleData.Female_1_Data
            Case Mixed_Devices.Male_1
                Return scaleData.Male_1_Data
            Case Mixed_Devices.Female_2
                Return scaleData.Female_2_Data
            Case Mixed_Devices.Male_2
                Return scaleData.Male_2_Data
            Case Else
                Return scaleData.Common_Data
        End Select
    End Function

    Public Function GetItemBuffer(ByVal target_device_buffer As Mixed_Devices) As Byte()

        Select Case target_device_buffer
            Case Mixed_Devices.Female_1
                Return scaleData.Female_1_Buffer
            Case Mixed_Devices.Male_1
                Return scaleData.Male_1_Buffer
            Case Mixed_Devices.Female_2
                Return scaleData.Female_2_Buffer
            Case Mixed_Devices.Male_2
                Return scaleData.Male_2_Buffer
            Case Mixed_Devices.Average
                Return scaleData.Common_Buffer
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Stores the caller's array itself, so later changes to it show here.
    ''' </summary>
    Public Sub SetItemBuffer(ByVal target_device_buffer As Mixed_Devices, ByVal Buffer() As Byte)
        Select Case target_device_buffer
            Case Mixed_Devices.Female_1
                scaleData.Female_1_Buffer = Buffer
            Case Mixed_Devices.Male_1
                scaleData.Male_1_Buffer = Buffer
            Case Mixed_Devices.Female_2
                scaleData.Female_2_Buffer = Buffer
            Case Mixed_Devices.Male_2
                scaleData.Male_2_Buffer = Buffer
            Case Mixed_Devices.Average
                scaleData.Common_Buffer = Buffer
        End Select
    End Sub

    ''' <summary>
    ''' New Byte(new_size) holds new_size + 1 bytes. The old contents are dropped.
    ''' </summary>
    Public Sub InitItemBuffer(ByVal target_device_buffer As Mixed_Devices, ByVal new_size As Integer)
        SetItemBuffer(target_device_buffer, New Byte(new_size) {})
    End Sub

End Structure
