' Copies settings the user edited in the grids into the class's system-parameter structures,
' converting values into the form those structures hold. Most values are looked up by name in
' dg_table. A few are read from column 1 of dg_display instead, at the row number found by name in
' dg_table. UpdateCurtainsStruct chooses which curtain structure to fill from m_intMemoryVersion
' and narrows the fields by controller type. For the two CROPUS types it also hands the same grids
' to UpdateZoneInletStruct.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Fills the soft min/max level structure from two grid rows. The differential comes from
    ''' dg_table and the temperature choice comes from dg_display.
    ''' </summary>
    Protected Sub UpdateSoftMinSetPoint(ByRef dg_table As datagridTable, dg_display As datagridDisplay)
        ' The grid value goes through DiffToTransmit, so Soft_Diff receives the converted
        ' differential rather than the figure shown in the grid. With Option Strict Off, the value
        ' returned from the grid converts implicitly to the field's type.
        m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Soft_Diff", 0, 0, Nothing))
        ' The row is found by name in dg_table, but the value is taken from column 1 of
        ' dg_display, so both grids must list this setting at the same row index.
        m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Temp_Choice", 0, Nothing) _
                                                          , 1)
    End Sub

#Region "Update Struct"
    ''' <summary>
    ''' Each memory-version range keeps curtain, inlet and attic settings in a different object with
    ''' its own fields. For example, version 17 fills m_objSys_VentAndCurtainLevelsNew and version
    ''' 20 fills TableVer5. Version 24, and also 0 or a negative value, falls to Case Else and fills
    ''' TableVer7.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainsStruct(dg_table As datagridTable, dg_display As datagridDisplay)
        Select Case m_intMemoryVersion
            ' Versions 1 to 10 form the only range that reads the curtain step, Inlet2 calibration
            ' and power-up calibration.
            Case 1 To 10
                m_objSys_VentAndCurtainLevels.CurtainStep = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TunnelCurtain_Step", 0, 0, Nothing)
                ' The two negated tests are joined with And, so TRCurtStopFan is read only when
                ' the controller is neither CROPUS_6 nor CROPUS_32. For those two types the field
                ' keeps its previous value.
                If Not m_enumPlatinumType = ControllerType.CROPUS_6 And Not m_enumPlatinumType = ControllerType.CROPUS_32 Then
                    m_objSys_VentAndCurtainLevels.TRCurtStopFan = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan", 0, 0, Nothing)
                End If
                m_objSys_VentAndCurtainLevels.Inlet2Day = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevels.Inlet2Level = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevels.Inlet2Calib = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib", 0, 0, Nothing)
                ' Like Temp_Choice, this value comes from column 1 of dg_display at the row index
                ' that dg_table gives for the name.
                m_objSys_VentAndCurtainLevels.PowerUpCalib = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib", 0, Nothing) _
                                                          , 1)
                ' Attic temperatures pass through TempToTransmit, and the from/to times pass
                ' through FromTimeToNum. The grid text is therefore stored in the structure's
                ' numeric form, not as displayed.
                m_objSys_VentAndCurtainLevels.AtticMinTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticToLevel = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticFromTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticToTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                ' In this range the maximum attic temperature is stored in MaxTempForAttic. Later
                ' ranges read the same grid row into a field named AtticMaxTemp.
                m_objSys_VentAndCurtainLevels.MaxTempForAttic = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
            ' Versions 11 to 16 read TRCurtStopFan for every controller type, with no CROPUS
            ' exclusion. They read no curtain step or calibration values.
            Case 11 To 16
                m_objSys_VentAndCurtainLevels.TRCurtStopFan = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevels.Inlet2Day = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevels.Inlet2Level = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticMinTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticToLevel = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticFromTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticToTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.AtticMaxTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
            ' Version 17 alone writes to m_objSys_VentAndCurtainLevelsNew. It reads only the
            ' Inlet2 and attic values, with no fan-stop field.
            Case 17
                m_objSys_VentAndCurtainLevelsNew.Inlet2Day = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsNew.Inlet2Level = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsNew.AtticMinTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsNew.AtticToLevel = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsNew.AtticFromTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsNew.AtticToTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsNew.AtticMaxTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
            ' Versions 18 to 23 read the same attic and Inlet2 rows as version 17, but into the
            ' TableVer5 object.
            Case 18 To 23
                m_objSys_VentAndCurtainLevelsTableVer5.AtticMinTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer5.AtticToLevel = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer5.AtticFromTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer5.AtticToTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer5.AtticMaxTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer5.Inlet2Day = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer5.Inlet2Level = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing))
            ' Any other version fills TableVer7. Here Inlet2Day and Inlet2Level are indexed, one
            ' slot per extra curtain stage, and are read from rows named SysParVer7_Curts_* rather
            ' than Sys_CurtainsSetup_Struct.*.
            Case Else
                m_objSys_VentAndCurtainLevelsTableVer7.AtticMinTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer7.AtticToLevel = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer7.AtticFromTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer7.AtticToTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer7.AtticMaxTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
                ' The controller type decides how many Inlet2 slots are taken from the grid.
                Select Case m_enumPlatinumType
                    ' These types fill slots 0 to 2 from the Sec, Third and Forth rows.
                    Case ControllerType.NET_16,
                         ControllerType.NET_32, ControllerType.NET_32_TUNNEL, ControllerType.CROPUS_32,
                         ControllerType.Suprima, ControllerType.EVS2_8, ControllerType.EVS2_24, ControllerType.EVS2_32
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(0) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecDay", 0, 0, Nothing)
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Level(0) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecLevel", 0, 0, Nothing)
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(1) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ThirdDay", 0, 0, Nothing)
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Level(1) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ThirdLevel", 0, 0, Nothing)
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(2) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ForthDay", 0, 0, Nothing)
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Level(2) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ForthLevel", 0, 0, Nothing)
                    ' All remaining types fill only slot 0. Slots 1 and 2 are left as they were
                    ' before the call.
                    Case Else
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(0) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecDay", 0, 0, Nothing)
                        m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Level(0) = Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecLevel", 0, 0, Nothing)
                End Select
        End Select
        ' This runs after whichever version branch was taken, so CROPUS controllers get both the
        ' curtain fields and the zone inlet structure updated from the same grids.
        If m_enumPlatinumType = ControllerType.CROPUS_6 Or m_enumPlatinumType = ControllerType.CROPUS_32 Then
            UpdateZoneInletStruct(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Fills m_objSysCurtainCalibration from its own named rows, without checking the memory
    ''' version or controller type.
    ''' </summary>
    Protected Sub UpdateCurtainCalibrationStruct(dg_table As datagridTable, dg_display As datagridDisplay)
        ' Both times are converted by FromTimeToNum before storage, matching how the attic times
        ' are handled.
        m_objSysCurtainCalibration.From_Time = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_structCurtainCalibration.FromTime", 0, 0, Nothing))
        m_objSysCurtainCalibration.To_Time = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_structCurtainCalibration.ToTime", 0, 0, Nothing))
        m_objSysCurtainCalibration.Curtain_Step = Utilities.GetValueFromGridByName(dg_table, "Sys_structCurtainCalibration.CurtainStep", 0, 0, Nothing)
        ' Power-up calibration is read from column 1 of dg_display at the row index found in
        ' dg_table, so the two grids must stay row-aligned.
        m_objSysCurtainCalibration.Power_Up_Calib = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_structCurtainCalibration.PowerUpCalib", 0, Nothing) _
                                                                     , 1)
        ' The curtain step and Prox2 edge are stored as read, with no conversion.
        m_objSysCurtainCalibration.Prox2_Edge = Utilities.GetValueFromGridByName(dg_table, "Sys_structCurtainCalibration.Prox2Edge", 0, 0, Nothing)
        ' Only this value is converted with TempToTransmit, so the structure holds the transmitted
        ' temperature form.
        m_objSysCurtainCalibration.Close_Below_Out_Temp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_structCurtainCalibration.CloseBelowOutTemp", 0, 0, Nothing))
    End Sub
#End Region
End Class
