' Holds, for one controller, the system parameter table objects and option lists, and exposes a
' few of their values as read-only properties. The constructor sets the table's command ID, name
' and header display through inherited fields, and each property reads straight from one of the
' protected table objects. Every property guards its read with a Try block. An exception,
' including one from a table object that is still Nothing, is logged with the table name, property
' name, controller ID and command 57, and a fixed default is returned in place of the value.
Imports Ralsator
Imports DevicesGroupsManager.modDeclarations
Imports Ralsator.modDefines
Imports Ralsator.clsProperties

Imports DataTypes.modConsts
Imports ControllerConfiguration
Imports SolnoLio
Imports DevicesGroupsManager
Imports DTAlarmSetting = DevicesGroupsManager.AlarmSetting
Imports DalnoMex


Partial Public Class SystemParameters
    Inherits cPlatinumProTable
  
   
#Region " Constructor & Variables "
    ''' <summary>
    ''' Table objects for each group of system settings. The constructor creates none of them, so
    ''' each stays Nothing until assigned, and the properties below return their defaults while
    ''' theirs is unset.
    ''' </summary>
    Protected m_objSys_Temp_Curve As Sys_TemperatureCurve
    Protected m_objSys_RadiantHeaters As Sys_RadiantHeaters
    Protected m_objSys_VentilationLevels As Sys_VentilationLevels
    Protected m_objSys_VentilationLevelsByWeight As Sys_ByWeightMinMaxLevel
    Protected m_objSys_StirFan As Sys_StirFan
    Protected m_objSys_StaticPressure As Sys_StaticPressure
    Protected m_objSys_CoolPad As Sys_CoolPad
    Protected m_objSys_Foggers As Sys_Foggers
    ''' <summary>
    ''' Declared as Object, so the compiler checks no members here: any value may be stored, and its
    ''' members are reached only by late binding, which fails at run time rather than at compile
    ''' time.
    ''' </summary>
    Protected m_objSys_Humidity As Object
    Protected m_objSys_SoftMinMaxLevel As Sys_SoftMinMaxLevel
    Protected m_objSys_VentAndCurtainLevels As Sys_VentAndCurtainLevels
    Protected m_objSys_VentAndCurtainLevelsNew As Sys_VentAndCurtainLevelsNew
    Protected m_objSys_VentAndCurtainLevelsTableVer5 As Sys_VentAndCurtainLevelsTableVer5
    Protected m_objSys_VentAndCurtainLevelsTableVer7 As Sys_VentAndCurtainLevelsTableVer7
    Protected m_objSys_SpeedFan As Sys_STDVar_Speed
    Protected m_objSys_Light As Sys_Light
    Protected m_objFeedQuantityUpdate As FeedQuantityUpdate
    Protected m_objFeedQuantity As Sys_NewFeedInventory
    Protected m_objActiveSilo As ActiveSilo
    Protected m_objSys_EmergencySet As Sys_EmergencySet
    Protected m_objSys_Alarm_Setting As Sys_Alarm_Setting
    Protected m_objSys_MinimumVentTimer As Sys_MinimumVentTimer
    ''' <summary>
    ''' Object-typed like the humidity field, with the same late-bound member access.
    ''' </summary>
    Protected m_objSys_CO2 As Object
    Protected m_objSys_CO2_STD As Sys_CO2_STD
    Protected m_objSys_Ammonia_Pre As Sys_Ammonia_Pre
    Protected m_objSys_Ammonia_STD As Sys_Ammonia_STD
    Protected m_objSys_WaterAndFeed As Sys_WaterAndFeed
    Protected m_objSys_WaterAndFeed_Bre As Sys_WaterAndFeed_Breeder
    Protected m_objSys_WaterAndFeed_Bre_New As Sys_WaterAndFeed_BreederNew
    Protected m_objSys_VariabletHeaters As Sys_VariabletHeaters
    Protected m_objSys_NaturalProgram As Sys_NaturalProgram
    Protected m_objSysSTD_Curtain As Sys_STD_Curtain
    Protected m_objListSysTables As New Collection

    Protected ParamsFormat As New Collection
    Protected SearchedValue as Object = ""
    Protected header_rows() as Byte
    Protected header_rows_list as new system.collections.Generic.List(Of Integer)
    Protected combo_rows as new system.collections.Generic.List(Of Object)
    Protected Decimal_rows  as new system.collections.Generic.List(Of Object)

    Protected m_strListActiveFeeder as new System.Collections.Generic.List(Of string)
    Protected m_strListVarHeatMode as new System.Collections.Generic.List(Of string)
    Protected m_strListFloorHeat as new System.Collections.Generic.List(Of string)
    Protected m_strListVentPress as new System.Collections.Generic.List(Of string)
    Protected m_strList_SysNaturalProgram as new System.Collections.Generic.List(Of string)
    Protected m_strList_SysEnableRotation as new System.Collections.Generic.List(Of string)
    Protected m_strList_SysTunnelAsNatural as new System.Collections.Generic.List(Of string)
    Protected m_strList_SysStop_Run as new System.Collections.Generic.List(Of string)
    Protected m_strList_SysHumTreatmentSTD as new System.Collections.Generic.List(Of string)
    Protected m_boolUpdateSilo As Boolean = false
    Protected m_listStrInOutAtticText as new System.Collections.Generic.List(Of string)
    Protected m_strListTunnel  as new System.Collections.Generic.List(Of string)
    Protected m_strVentLevel    as new System.Collections.Generic.List(Of string)
    Protected m_strListAttic_Stop_Fan    as new System.Collections.Generic.List(Of string)
    Protected m_strListQuantity    as new System.Collections.Generic.List(Of string)
    Protected m_strListQuantityVer25    as new System.Collections.Generic.List(Of string)
    Protected m_strListLight    as new System.Collections.Generic.List(Of string)
    Protected m_strListZoneInletOperationMode as New System.Collections.Generic.List(Of String)
    Protected m_strListLightString as New System.Collections.Generic.List(Of String)
    Protected m_objSys_STDFoggers as Sys_STDFoggers
    Protected m_objSys_STDVar_Speed as Sys_STDVar_Speed
    Protected m_objSysFloorHeater as Sys_FloorHeater
    Protected m_objSysHumidity_STD as Sys_Humidity_STD
    Protected m_objSysCycleHeater as Sys_CycleHeaters
    Protected m_objSysCurtainCalibration as Sys_CurtainCalibration
    Protected m_objSysWaterOnDemand as Sys_WaterOnDemand
    Protected StartRowToLockCell as Short
    Private m_listFans as new System.Collections.Generic.Dictionary(Of integer,String)
    Private m_listTunnelFan as new System.Collections.Generic.Dictionary(Of integer,String)
Private m_listWOD as new Dictionary(Of integer,String)
    Private m_strListTempChoice as New List(Of String)
    private m_strListSTDStir as new list(Of string)
 #end Region

    Public Sub New()
        MyBase.New()
        ' 57 is this table's command ID. The error logs in the properties pass the same literal
        ' instead of reading this field, so the two must be changed together.
        m_intTableCommandID = 57
        _ShowColumnsHeader = False
        m_strTableName = "SystemParameters"


    End Sub
    Public READONLY PROPERTY ZoneInletOpMode as Byte
        GET
            Try
                ' The zone inlet setting is in the vent and curtain set point the memory version
                ' reads (the Ver7, Ver5, New or first one; the related list holds one of them).
                Dim objLevels As Object = If(If(If(CObj(m_objSys_VentAndCurtainLevelsTableVer7), m_objSys_VentAndCurtainLevelsTableVer5), m_objSys_VentAndCurtainLevelsNew), m_objSys_VentAndCurtainLevels)
                ' If all four vent and curtain objects are Nothing, the chained If yields Nothing
                ' and this late-bound read throws, so the Catch returns 0. For example, with only
                ' the New version set, Ver7 and Ver5 fall through and New is read.
                Return objLevels.m_structZoneInletSet.IsByPosition
            Catch ex As Exception
                ' Logs under the name IsByPosition, so entries for this property are found by that
                ' name rather than by ZoneInletOpMode.
                Utilities.WriteErrorToFile("SystemParameters", "IsByPosition", m_intControllerID, 57, ex.ToString(), 0, False, "", False)
                Return 0
            End Try
        END GET
    END PROPERTY
    Public Readonly Property SideVent() As modConsts.SIDE_VENT
        Get
            Try
                ' Throws if the static pressure table is unset, and the Catch turns that into
                ' SIDE_VENT.Vent.
                Return m_objSys_StaticPressure.SideVent
            Catch ex As Exception
                Utilities.WriteErrorToFile("SystemParameters", "SideVent", m_intControllerID, 57, ex.ToString(), 0, False, "", False)
                ' Callers cannot tell this default from a real Vent setting; only the log entry
                ' shows that the read failed.
                Return modConsts.SIDE_VENT.Vent
            End Try
        End Get
    End Property
    Public Readonly Property Quantity() As Byte
        Get
            Try
                ' Same pattern as the other properties: an unset water and feed table throws here
                ' and is caught below.
                Return m_objSys_WaterAndFeed.Quantity
            Catch ex As Exception
                Utilities.WriteErrorToFile("SystemParameters", "Quantity", m_intControllerID, 57, ex.ToString(), 0, False, "", False)
                ' A failed read and a stored quantity of 0 look the same to callers.
                Return 0
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns True for any primary and offset and touches no field, so a caller that checks the
    ''' result treats every call as a successful read.
    ''' </summary>
    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean
        Return True
    End Function

End Class
