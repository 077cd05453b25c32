Imports Ralsator
Imports DalnoMex
Public Class StirFanLevels
    Inherits Ralsator.StirFanLevels

    ''' <summary>
    ''' The base call fills the variable speed lists. They are cleared and refilled here from the
    ''' FAN_VENT_28_AO to JET_AO range only.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'Check if table needday fan curve
        m_ListboolExistVarSpeedFan.Clear()
        m_listEnumVarSpeed.Clear()

        'check visibility for each of the current fans
        MyBase.GetExistVarSpeedFans(Analog_Outputs.FAN_VENT_28_AO, Analog_Outputs.JET_AO)


        ' Images start after the Step column and one column per variable speed curve. For example,
        ' 3 curves put images at column 4. Copying starts at the buffer's first table byte (index 1).
        m_intImagesStartColumn = Me.m_listEnumVarSpeed.Count + 1 'STEP ANIMAL(new locatuin of animal image)

        'table doesnt have binary pwm/freq... column ,but contains var speed curves
        m_intCopyDataStartIndex = 1

    End Sub

    Protected Overrides Sub GetActualDevices()
        Dim i As Relays

        ' Fans are added in enum order, and only those present in the layout.
        For i = Relays.STIRFAN1 To Relays.VARIABLE_STIR_FAN_4
            'PREV_replaced frm&array size  'using relays layout 
            If Utilities.RelayExist(Me._RelaysLayout, i) Then
                Me.m_listEnumStirFans.Add(i)
            End If
        Next

    End Sub


    ''' <summary>
    ''' intMode counts the entries written and starts at 0. When GetFanMode is False, nothing is
    ''' written. Each fan's mode is looked up by its offset from TRICKL.
    ''' </summary>
    Protected Overrides Sub SetLevelDevicesData(ByRef LevelCompleteInfo As Object, Optional ByVal GetFanMode As Boolean = True)
        Dim EnumMode As StirFanLevels.StirFanWorkingMode
        Dim intMode As Integer
        Dim i As Integer = 0

        'fill FAN data
        '*************
        For i = 0 To m_listEnumStirFans.Count - 1 'fans

            If GetFanMode Then
                EnumMode = GetDeviceFanMode(LevelCompleteInfo.LevelStirFanTotalMode, m_listEnumStirFans(i) - Relays.TRICKL)
                LevelCompleteInfo.DeviceFanModes(intMode) = EnumMode
                LevelCompleteInfo.DeviceID(intMode) = m_listEnumStirFans(i)
                intMode += 1
            End If
        Next
        '*************

    End Sub

End Class
