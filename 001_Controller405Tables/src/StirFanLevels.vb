' Specializes a shared stir-fan level table for this controller. It rebuilds the variable-speed
' fan list from analog outputs VARSTIRSPEED1 through VARSTIRSPEED4. It takes stir fans from the
' relays STIRFAN1 through relay value 109 that exist in the layout. It then records each fan's
' working mode and ID per level.
Imports DalnoMex
Imports Ralsator
Public Class StirFanLevels
    Inherits Ralsator.StirFanLevels


    Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        '---- Build list of existing Variable Speed fans
        m_ListboolExistVarSpeedFan.Clear()
        m_listEnumVarSpeed.Clear()
        GetExistVarSpeedFans(modConsts.Analog_Outputs.VARSTIRSPEED1, modConsts.Analog_Outputs.VARSTIRSPEED4)
        ' The image columns start one column past the variable-speed fan columns.
        m_intImagesStartColumn = m_listEnumVarSpeed.Count + 1

        m_intCopyDataStartIndex = 9
    End Sub

    Protected Overrides Sub GetActualDevices()
        For index As modConsts.Relays = modConsts.Relays.STIRFAN1 To CType(109, modConsts.Relays)
            If Utilities.RelayExist(_RelaysLayout, index) Then
                m_listEnumStirFans.Add(index)
            End If
        Next
    End Sub


    Protected Overrides Sub SetLevelDevicesData(ByRef LevelCompleteInfo As Object, Optional ByVal GetFanMode As Boolean = True)
        Dim i As Integer
        Dim j As Integer
        Dim flag As StirFanWorkingMode
        For j = 0 To m_listEnumStirFans.Count - 1
            If GetFanMode Then
                ' The relay's enum value minus 95 is the position passed to GetDeviceFanMode, so
                ' relay 100 gives 5.
                flag = GetDeviceFanMode(LevelCompleteInfo.LevelStirFanTotalMode, m_listEnumStirFans.Item(j) - 95S)
                LevelCompleteInfo.DeviceFanModes(i) = flag
                LevelCompleteInfo.DeviceID(i) = m_listEnumStirFans.Item(j)
                ' i counts only written entries, so modes and IDs are packed from index 0.
                i = i + 1
            End If
        Next
    End Sub
End Class
