' Keeps per-device history records for two scale setups. ScaleSexed_History routes items between
' lists for scale 1, scale 2 and an average. ScaleMixed_History does the same for female and male
' lists of two scales plus an average. Every public method takes a device enum value and uses a
' Select Case to pick the matching list or byte buffer inside its scaleData member, so that value
' alone decides where data goes. init forwards to scaleData.init, and the other methods work on
' whatever lists and buffers that leaves in place. Unmatched device values change nothing, or
' yield Nothing or zero.
Option Strict Off
Option Explicit On
''' <summary>
''' Being a Structure, each copy of this value carries its own scaleData field, so methods called on
''' a copy (for example one returned by a property) change only that copy.
''' </summary>
Structure ScaleSexed_History
    ''' <summary>
    ''' Private, so the lists and buffers are reachable only through the device-keyed methods below.
    ''' </summary>
    Private scaleData As ScaleSexedHistoryData
    Public Sub init()
        scaleData.init()
    End Sub

    ''' <summary>
    ''' Empties the three history lists but leaves the three byte buffers as they are.
    ''' </summary>
    Public Sub Clear()
        scaleData.Scale_1_Data.Clear()
        scaleData.Scale_2_Data.Clear()
        scaleData.Common_Data.Clear()
    End Sub

    ''' <summary>
    ''' The item goes into exactly one list, chosen by the device value; an unmatched value drops it
    ''' silently.
    ''' </summary>
    Public Sub AddItem(ByVal item As ScaleHistory_Struct, ByVal target_device_list As Sexed_Devices)
        Select Case target_device_list
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Data.Add(item)
            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Data.Add(item)
            Case Sexed_Devices.Average
                scaleData.Common_Data.Add(item)
        End Select

    End Sub

    ''' <summary>
    ''' item_index is passed straight to RemoveAt with no range check here, so an index outside the
    ''' chosen list is left to that list's own handling.
    ''' </summary>
    Public Sub RemoveItem(ByVal target_device_list As Sexed_Devices, ByVal item_index As Integer)

        Select Case target_device_list
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Data.RemoveAt(item_index)
            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Data.RemoveAt(item_index)
            Case Sexed_Devices.Average
                scaleData.Common_Data.RemoveAt(item_index)
        End Select

    End Sub

    ''' <summary>
    ''' Copies five fields (C_V, Unif, Count, S_D, Weight) one by one into the caller's item, so any
    ''' other field of item keeps what the caller put there. Unlike the mixed version, there is no
    ''' empty-list check before indexing.
    ''' </summary>
    Public Sub GetItem(ByVal index As Integer, ByRef item As ScaleHistory_Struct, ByVal src_device_list As Sexed_Devices)


        Select Case src_device_list
            Case Sexed_Devices.Scale_1
                item.C_V = scaleData.Scale_1_Data(index).C_V
                item.Unif = scaleData.Scale_1_Data(index).Unif
                item.Count = scaleData.Scale_1_Data(index).Count
                item.S_D = scaleData.Scale_1_Data(index).S_D
                item.Weight = scaleData.Scale_1_Data(index).Weight
            Case Sexed_Devices.Scale_2
                item.C_V = scaleData.Scale_2_Data(index).C_V
                item.Unif = scaleData.Scale_2_Data(index).Unif
                item.Count = scaleData.Scale_2_Data(index).Count
                item.S_D = scaleData.Scale_2_Data(index).S_D
                item.Weight = scaleData.Scale_2_Data(index).Weight
            Case Sexed_Devices.Average
                item.C_V = scaleData.Common_Data(index).C_V
                item.Unif = scaleData.Common_Data(index).Unif
                item.Count = scaleData.Common_Data(index).Count
                item.S_D = scaleData.Common_Data(index).S_D
                item.Weight = scaleData.Common_Data(index).Weight
        End Select
    End Sub

    ''' <summary>
    ''' Falls off the end for an unmatched device, which in Visual Basic returns the Integer default
    ''' of 0, the same answer as an empty list.
    ''' </summary>
    Public Function GetNumberOfItemsInList(ByVal requested_list As Sexed_Devices) As Integer
        Select Case requested_list
            Case Sexed_Devices.Scale_1
                Return scaleData.Scale_1_Data.Count
            Case Sexed_Devices.Scale_2
                Return scaleData.Scale_2_Data.Count
            Case Sexed_Devices.Average
                Return scaleData.Common_Data.Count
        End Select
    End Function


    Public Function GetItemBuffer(ByVal target_device_buffer As Sexed_Devices) As Byte()
        Select Case target_device_buffer
            Case Sexed_Devices.Scale_1
                Return scaleData.Scale_1_Buffer
            Case Sexed_Devices.Scale_2
                Return scaleData.Scale_2_Buffer
            Case Sexed_Devices.Average
                Return scaleData.Common_Buffer
        End Select
        ' Reached only when no case matched.
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the caller's array reference itself, with no copy made, and Nothing is accepted as a
    ''' value.
    ''' </summary>
    Public Sub SetItemBuffer(ByVal target_device_buffer As Sexed_Devices, ByVal Buffer As Byte())
        Select Case target_device_buffer
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Buffer = Buffer
            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Buffer = Buffer
            Case Sexed_Devices.Average
                scaleData.Common_Buffer = Buffer
        End Select
    End Sub

    ''' <summary>
    ''' VB array sizes are upper indices, so New Byte(new_size) {} holds new_size + 1 bytes:
    ''' new_size 10 gives 11 zeroed bytes, and new_size -1 gives an empty array. Any earlier buffer
    ''' for that device is replaced.
    ''' </summary>
    Public Function InitItemBuffer(ByVal target_device_buffer As Sexed_Devices, ByVal new_size As Integer)
        Select Case target_device_buffer
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Buffer = New Byte(new_size) {}
            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Buffer = New Byte(new_size) {}
            Case Sexed_Devices.Average
                scaleData.Common_Buffer = New Byte(new_size) {}
        End Select
        ' Declared with no return type, so under Option Strict Off it returns Object, and that
        ' value is always Nothing.
        Return Nothing

    End Function
End Structure


''' <summary>
''' Same routing scheme as ScaleSexed_History, widened to five device lists and five buffers.
''' </summary>
Structure ScaleMixed_History
    ''' <summary>
    ''' Public here, so callers can also reach the lists and buffers directly, outside the device
    ''' routing.
    ''' </summary>
    Public scaleData As ScaleMixedHistoryData
    Public Sub init()
        scaleData.init()
    End Sub

    ''' <summary>
    ''' Clears the five lists only; the five buffers keep their contents.
    ''' </summary>
    Public Sub Clear()
        scaleData.Female_1_Data.Clear()
        scaleData.Male_1_Data.Clear()
        scaleData.Female_2_Data.Clear()
        scaleData.Male_2_Data.Clear()
        scaleData.Common_Data.Clear()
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

    Public Sub RemoveItem(ByVal target_device_list As Sexed_Devices, ByVal item_index As Integer)

        Select Case target_device_list
            Case Sexed_Devices.Scale_1
                scaleData.Female_1_Data.RemoveAt(item_index)
            Case Sexed_Devices.Scale_2
                scaleData.Male_1_Data.RemoveAt(item_index)
            Case Sexed_Devices.Average
                scaleData.Female_2_Data.RemoveAt(item_index)
            Case Mixed_Devices.Male_2
                scaleData.Male_2_Data.RemoveAt(item_index)
            Case Mixed_Devices.Average
                scaleData.Common_Data.RemoveAt(item_index)
        End Select

    End Sub

    ''' <summary>
    ''' Each case first checks for an empty list and returns with item untouched. An empty list and
    ''' an unmatched device therefore look the same to the caller. A non-empty list with an
    ''' out-of-range index is not guarded here.
    ''' </summary>
    Public Sub GetItem(ByVal index As Integer, ByRef item As ScaleHistory_Struct, ByVal src_device_list As Mixed_Devices)

        Select Case src_device_list
            Case Mixed_Devices.Female_1
                If scaleData.Female_1_Data.Count = 0 Then Exit Sub
                item.C_V = scaleData.Female_1_Data(index).C_V
                item.Unif = scaleData.Female_1_Data(index).Unif
                item.Count = scaleData.Female_1_Data(index).Count
                item.S_D = scaleData.Female_1_Data(index).S_D
                item.Weight = scaleData.Female_1_Data(index).Weight
            Case Mixed_Devices.Male_1
                If scaleData.Male_1_Data.Count = 0 Then Exit Sub
                item.C_V = scaleData.Male_1_Data(index).C_V
                item.Unif = scaleData.Male_1_Data(index).Unif
                item.Count = scaleData.Male_1_Data(index).Count
                item.S_D = scaleData.Male_1_Data(index).S_D
                item.Weight = scaleData.Male_1_Data(index).Weight
            Case Mixed_Devices.Female_2
                If scaleData.Female_2_Data.Count = 0 Then Exit Sub
                item.C_V = scaleData.Female_2_Data(index).C_V
                item.Unif = scaleData.Female_2_Data(index).Unif
                item.Count = scaleData.Female_2_Data(index).Count
                item.S_D = scaleData.Female_2_Data(index).S_D
                item.Weight = scaleData.Female_2_Data(index).Weight
            Case Mixed_Devices.Male_2
                If scaleData.Male_2_Data.Count = 0 Then Exit Sub
                item.C_V = scaleData.Male_2_Data(index).C_V
                item.Unif = scaleData.Male_2_Data(index).Unif
                item.Count = scaleData.Male_2_Data(index).Count
                item.S_D = scaleData.Male_2_Data(index).S_D
                item.Weight = scaleData.Male_2_Data(index).Weight
            Case Mixed_Devices.Average
                If scaleData.Common_Data.Count = 0 Then Exit Sub
                item.C_V = scaleData.Common_Data(index).C_V
                item.Unif = scaleData.Common_Data(index).Unif
                item.Count = scaleData.Common_Data(index).Count
                item.S_D = scaleData.Common_Data(index).S_D
                item.Weight = scaleData.Common_Data(index).Weight
        End Select
    End Sub

    ''' <summary>
    ''' An unmatched device returns the Integer default 0.
    ''' </summary>
    Public Function GetNumberOfItemsInList(ByVal requested_list As Mixed_Devices) As Integer
        Select Case requested_list
            Case Mixed_Devices.Female_1
                Return scaleData.Female_1_Data.Count
            Case Mixed_Devices.Male_1
                Return scaleData.Male_1_Data.Count
            Case Mixed_Devices.Female_2
                Return scaleData.Female_2_Data.Count
            Case Mixed_Devices.Male_2
                Return scaleData.Male_2_Data.Count
            Case Mixed_Devices.Average
                Return scaleData.Common_Data.Count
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
        ' Reached only when no case matched.
        Return Nothing
    End Function

    Public Sub SetItemBuffer(ByVal target_device_buffer As Mixed_Devices, ByVal Buffer As Byte())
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
    ''' Allocates new_size + 1 zeroed bytes for the chosen device, so new_size 0 gives one byte. Any
    ''' earlier buffer is replaced, and the function's result is always Nothing.
    ''' </summary>
    Public Function InitItemBuffer(ByVal target_device_buffer As Mixed_Devices, ByVal new_size As Integer)
        Select Case target_device_buffer
            Case Mixed_Devices.Female_1
                scaleData.Female_1_Buffer = New Byte(new_size) {}
            Case Mixed_Devices.Male_1
                scaleData.Male_1_Buffer = New Byte(new_size) {}
            Case Mixed_Devices.Female_2
                scaleData.Female_2_Buffer = New Byte(new_size) {}
            Case Mixed_Devices.Male_2
                scaleData.Male_2_Buffer = New Byte(new_size) {}
            Case Mixed_Devices.Average
                scaleData.Common_Buffer = New Byte(new_size) {}
        End Select
        Return Nothing
    End Function
End Structure
