' Fills the option lists that the SystemParameters table offers, after the base class has run its
' own initialization. Relay choices are registered with a RelayOptionManager per relay and per
' smart type. Tunnel fan choices are built as localized label lists, one set with triac and one
' without, each keyed by the relay count looked up for the type. Analog output choices depend on
' the original smart type and on ControllerVersionMinor. Every list is only appended to and
' nothing here clears it first, so the fields are expected to be empty when this runs.
Imports Microsoft.VisualBasic.CompilerServices


Imports DalnoMex

Partial Public Class SystemParameters
  Inherits cSmartTable

  Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
    ' The base initialization runs first, so anything it prepares is in place before any list
    ' below is filled.
    MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    ' A new helper is created on every call and replaces any earlier one. Its relay labels come
    ' from the localized "SM_Relay" text.
    m_objRelayHelper = New RelayOptionManager(m_objDeviceManager.DevicesGroupIDsTranslator, CStr(Language("SM_Relay")))

    ' In each CreateRelayOptionForSmart call the two arrays pair up by position: the i-th device
    ' group goes with the i-th string. For example, Relay_1 on Smart4 gives MV_FAN with "1" and
    ' FLOOR_HEAT with "". In every call here both arrays have the same length, and any new call
    ' should keep them equal.
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_1, SmartType.Smart4, _
        New DevicesGroups() {DevicesGroups.MV_FAN, DevicesGroups.FLOOR_HEAT}, _
        New String() {"1", ""})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_1, SmartType.Smart4G5, _
        New DevicesGroups() {DevicesGroups.MV_FAN, DevicesGroups.FLOOR_HEAT}, _
        New String() {"1", ""})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_1, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.MV_FAN, DevicesGroups.FLOOR_HEAT}, _
        New String() {"1", ""})

    ' Relay_2 offers a different number of groups per type: two on Smart4, four on Smart4G5
    ' (adding TIMER and LIGHT), and three on Smart4S4 (adding TIMER only).
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_2, SmartType.Smart4, _
        New DevicesGroups() {DevicesGroups.MV_FAN, DevicesGroups.ROOM_HEAT}, _
        New String() {"2", ""})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_2, SmartType.Smart4G5, _
        New DevicesGroups() {DevicesGroups.MV_FAN, DevicesGroups.TIMER, DevicesGroups.LIGHT, DevicesGroups.ROOM_HEAT}, _
        New String() {"2", "1", "", ""})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_2, SmartType.Smart4S4, _
      New DevicesGroups() {DevicesGroups.MV_FAN, DevicesGroups.TIMER, DevicesGroups.ROOM_HEAT}, _
      New String() {"2", "1", ""})

    ' Relay_3 offers the same two groups on all three types. Only the string paired with
    ' ON_OFF_FAN differs: "3" on Smart4 and "5" on the other two.
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_3, SmartType.Smart4, _
        New DevicesGroups() {DevicesGroups.COOL, DevicesGroups.ON_OFF_FAN}, _
        New String() {"", "3"})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_3, SmartType.Smart4G5, _
        New DevicesGroups() {DevicesGroups.COOL, DevicesGroups.ON_OFF_FAN}, _
        New String() {"", "5"})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_3, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.COOL, DevicesGroups.ON_OFF_FAN}, _
        New String() {"", "5"})

    ' On Smart4, Relay_4 carries only ALARM. On Smart4G5 and Smart4S4 it offers ON_OFF_FAN and
    ' CURTAIN_OPEN instead.
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_4, SmartType.Smart4, _
        New DevicesGroups() {DevicesGroups.ALARM}, _
        New String() {""})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_4, SmartType.Smart4G5, _
        New DevicesGroups() {DevicesGroups.ON_OFF_FAN, DevicesGroups.CURTAIN_OPEN}, _
        New String() {"6&7", "1"})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_4, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.ON_OFF_FAN, DevicesGroups.CURTAIN_OPEN}, _
        New String() {"6&7", "1"})

    ' Relay_6 and higher are registered only for Smart4G5 and Smart4S4, so Smart4 gets no options
    ' above Relay_4. No call here registers Relay_5 or Relay_7.
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_6, SmartType.Smart4G5, _
        New DevicesGroups() {DevicesGroups.ON_OFF_FAN, DevicesGroups.CURTAIN_OPEN, DevicesGroups.TIMER}, _
        New String() {"3&4", "2", "2&3"})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_6, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.ON_OFF_FAN, DevicesGroups.CURTAIN_OPEN, DevicesGroups.TIMER}, _
        New String() {"3&4", "2", "2&3"})

    ' ALARM always lands on the highest relay registered for a type: Relay_4 on Smart4, Relay_8 on
    ' Smart4G5, and Relay_10 on Smart4S4. Relay_9 and Relay_10 exist only for Smart4S4.
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_8, SmartType.Smart4G5, _
        New DevicesGroups() {DevicesGroups.ALARM}, _
        New String() {""})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_8, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.ON_OFF_FAN}, _
        New String() {"8"})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_9, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.LIGHT, DevicesGroups.ON_OFF_FAN}, _
        New String() {"", "9"})
    m_objRelayHelper.CreateRelayOptionForSmart(RelaysNames.Relay_10, SmartType.Smart4S4, _
        New DevicesGroups() {DevicesGroups.ALARM}, _
        New String() {""})

    ' Each fan label is the localized text with a number appended by "&". For example,
    ' Language("SM_VarFan") & 1 gives that text followed by "1". This Smart4 list has seven
    ' entries, with "None" at position 0.
    m_listStrTunnelWithTriacSmart4.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_VarFan") & 2), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4)})
    ' The key is the value m_listIntNOFRelayForType holds for the type, not the type itself. Later
    ' lookups must therefore use that same value to find this list.
    m_listTunnelWithTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4), m_listStrTunnelWithTriacSmart4)
    ' This list repeats the Smart4 entries and adds Fan5 through Fan7, giving ten entries. It is
    ' stored under the Smart4G5 relay count.
    m_listStrTunnelWithTriacSmart8.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_VarFan") & 2), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4), _
                                                          CStr(Language("SM_Fan") & 5), _
                                                          CStr(Language("SM_Fan") & 6), _
                                                          CStr(Language("SM_Fan") & 7)})
    m_listTunnelWithTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4G5), m_listStrTunnelWithTriacSmart8)
    ' This list adds Fan8 and Fan9 on top of the previous one, giving twelve entries. It is stored
    ' under the Smart4S4 relay count.
    m_listStrTunnelWithTriacSmart10.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_VarFan") & 2), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4), _
                                                          CStr(Language("SM_Fan") & 5), _
                                                          CStr(Language("SM_Fan") & 6), _
                                                          CStr(Language("SM_Fan") & 7), _
                                                          CStr(Language("SM_Fan") & 8), _
                                                          CStr(Language("SM_Fan") & 9)})
    m_listTunnelWithTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4S4), m_listStrTunnelWithTriacSmart10)

    ' The outer map is keyed by a Boolean. True holds the with-triac lists, and the False entry is
    ' added in whichever branch below runs.
    m_listTunnelobj.Add(True, m_listTunnelWithTriac)


    ' From minor version 6 on, the no-triac lists match the with-triac lists exactly. Below 6 they
    ' leave out VarFan2, so each list is one entry shorter (6, 9 and 11), and every later entry
    ' moves up one position. For example, at minor 5 position 2 of the Smart4 list is MVFan1, not
    ' VarFan2.
    If ControllerVersionMinor >= 6 Then
      m_listStrTunnelNoTriacSmart4.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_VarFan") & 2), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4)})
      m_listTunnelNoTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4), m_listStrTunnelNoTriacSmart4)
      m_listStrTunnelNoTriacSmart8.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_VarFan") & 2), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4), _
                                                          CStr(Language("SM_Fan") & 5), _
                                                          CStr(Language("SM_Fan") & 6), _
                                                          CStr(Language("SM_Fan") & 7)})
      m_listTunnelNoTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4G5), m_listStrTunnelNoTriacSmart8)
      m_listStrTunnelNoTriacSmart10.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_VarFan") & 2), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4), _
                                                          CStr(Language("SM_Fan") & 5), _
                                                          CStr(Language("SM_Fan") & 6), _
                                                          CStr(Language("SM_Fan") & 7), _
                                                          CStr(Language("SM_Fan") & 8), _
                                                          CStr(Language("SM_Fan") & 9)})
      m_listTunnelNoTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4S4), m_listStrTunnelNoTriacSmart10)

      ' Exactly one of the two branches runs, so the False key is added once per call.
      m_listTunnelobj.Add(False, m_listTunnelNoTriac)
    Else
      ' Older-controller lists go straight from VarFan1 to MVFan1. The rest of the order matches
      ' the newer lists.
      m_listStrTunnelNoTriacSmart4.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4)})
      m_listTunnelNoTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4), m_listStrTunnelNoTriacSmart4)
      m_listStrTunnelNoTriacSmart8.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4), _
                                                          CStr(Language("SM_Fan") & 5), _
                                                          CStr(Language("SM_Fan") & 6), _
                                                          CStr(Language("SM_Fan") & 7)})
      m_listTunnelNoTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4G5), m_listStrTunnelNoTriacSmart8)
      m_listStrTunnelNoTriacSmart10.AddRange(New String() {CStr(Language("SM_None")), _
                                                          CStr(Language("SM_VarFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 1), _
                                                          CStr(Language("SM_MVFan") & 2), _
                                                          CStr(Language("SM_Fan") & 3), _
                                                          CStr(Language("SM_Fan") & 4), _
                                                          CStr(Language("SM_Fan") & 5), _
                                                          CStr(Language("SM_Fan") & 6), _
                                                          CStr(Language("SM_Fan") & 7), _
                                                          CStr(Language("SM_Fan") & 8), _
                                                          CStr(Language("SM_Fan") & 9)})
      m_listTunnelNoTriac.Add(m_listIntNOFRelayForType(SmartType.Smart4S4), m_listStrTunnelNoTriacSmart10)

      ' The same map object is stored under False as in the other branch; only its contents differ
      ' by version.
      m_listTunnelobj.Add(False, m_listTunnelNoTriac)
    End If

    ' In each of these fixed lists the entries follow their key suffix order, so the list position
    ' equals the suffix number (Point0 at 0, Point1 at 1, and so on).
    m_listStrTempCurve.AddRange(New String() {CStr(Language("SM_Curve_Point0")), _
                                              CStr(Language("SM_Curve_Point1")), _
                                              CStr(Language("SM_Curve_Point2"))})
    m_listStrTemp3_In_Out.AddRange(New String() {CStr(Language("SM_Temp_Sys0")), _
                                                 CStr(Language("SM_Temp_Sys1"))})

    m_listStrAllow_Natural.AddRange(New String() {CStr(Language("SM_NO_YES0")), _
                                                CStr(Language("SM_NO_YES1"))})
    ' NONE is the first Analog1 choice for every type. Analog2 gets its NONE entry inside each
    ' branch, under a label key that depends on the version.
    m_listAnalog1.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog1_Out0")))
    ' The choice depends on m_enumOriginalSmartType, not on any current type.
    Select Case m_enumOriginalSmartType
      Case SmartType.Smart4G5, SmartType.Smart4S4
        Select Case ControllerVersionMinor
          ' The 0 To 5 range lines up with the ">= 6" test above for non-negative versions. Any
          ' other value, including 6 and higher, falls to Case Else.
          Case 0 To 5
            m_listAnalog1.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog1_OutNoTriac1")))
            m_listAnalog2.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog2_Out0")))
            m_listAnalog2.Add(Analog_Outputs.VAR_HEATER, CStr(Language("SM_Analog2_Out1")))
          ' For newer controllers, Analog1 uses the "New" VAR_FAN label. Analog2 gains a VAR_FAN
          ' choice between NONE and VAR_HEATER, so VAR_HEATER moves from the second to the third
          ' entry.
          Case Else
            m_listAnalog1.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog1_OutNoTriacNew1")))
            m_listAnalog2.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog2_Out_New0")))
            m_listAnalog2.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog2_Out_New1")))
            m_listAnalog2.Add(Analog_Outputs.VAR_HEATER, CStr(Language("SM_Analog2_Out_New2")))
        End Select
      ' For Smart4PLC and Smart4G5S4, Analog1 also offers INLET. Analog2 stays NONE and VAR_HEATER
      ' whatever the controller version.
      Case SmartType.Smart4PLC, SmartType.Smart4G5S4
        m_listAnalog1.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog1_Out1")))
        m_listAnalog1.Add(Analog_Outputs.INLET, CStr(Language("SM_Analog1_Out2")))
        m_listAnalog2.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog2_Out0")))
        m_listAnalog2.Add(Analog_Outputs.VAR_HEATER, CStr(Language("SM_Analog2_Out1")))
      ' For Smart4, the Analog1 VAR_FAN label stays the same on every version, unlike Smart4G5 and
      ' Smart4S4. Only Analog2 follows the version split, in the same way as the branch above.
      Case SmartType.Smart4
        m_listAnalog1.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog1_OutNoTriac1")))
        Select Case ControllerVersionMinor
          Case 0 To 5
            m_listAnalog2.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog2_Out0")))
            m_listAnalog2.Add(Analog_Outputs.VAR_HEATER, CStr(Language("SM_Analog2_Out1")))
          Case Else
            m_listAnalog2.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog2_Out_New0")))
            m_listAnalog2.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog2_Out_New1")))
            m_listAnalog2.Add(Analog_Outputs.VAR_HEATER, CStr(Language("SM_Analog2_Out_New2")))
        End Select
      ' Any type not named above gets the same four entries as the Smart4PLC branch.
      Case Else
        m_listAnalog1.Add(Analog_Outputs.VAR_FAN, CStr(Language("SM_Analog1_Out1")))
        m_listAnalog1.Add(Analog_Outputs.INLET, CStr(Language("SM_Analog1_Out2")))
        m_listAnalog2.Add(Analog_Outputs.NONE, CStr(Language("SM_Analog2_Out0")))
        m_listAnalog2.Add(Analog_Outputs.VAR_HEATER, CStr(Language("SM_Analog2_Out1")))
    End Select

    ' Two digital choices, in the order of their key suffixes 0 and 1.
    m_listStrm_Digital.AddRange(New String() {CStr(Language("SM_Digital0")), _
                                            CStr(Language("SM_Digital1"))})
    ' Four choices, with the list position matching suffixes 0 through 3.
    m_listStrm_Pot.AddRange(New String() {CStr(Language("SM_Pot0")), _
                                          CStr(Language("SM_Pot1")), _
                                          CStr(Language("SM_Pot2")), _
                                          CStr(Language("SM_Pot3"))})
    ' Eight history choices, with the list position matching suffixes 0 through 7.
    m_listStrm_History.AddRange(New String() {CStr(Language("SM_Hist_Res0")), _
                                            CStr(Language("SM_Hist_Res1")), _
                                            CStr(Language("SM_Hist_Res2")), _
                                            CStr(Language("SM_Hist_Res3")), _
                                            CStr(Language("SM_Hist_Res4")), _
                                            CStr(Language("SM_Hist_Res5")), _
                                            CStr(Language("SM_Hist_Res6")), _
                                            CStr(Language("SM_Hist_Res7"))})

    ' This list reuses the same NO_YES label keys as m_listStrAllow_Natural, so both show
    ' identical text.
    m_listStrm_Empty_House.AddRange(New String() {CStr(Language("SM_NO_YES0")), _
                                  CStr(Language("SM_NO_YES1"))})

    ' Two temperature unit choices, at positions 0 and 1 by key suffix.
    m_listStrTempUnit.AddRange(New String() {CStr(Language("SM_Temp_Unit0")), _
                                             CStr(Language("SM_Temp_Unit1"))})

    ' Two choices, in the order of their key suffixes 0 and 1.
    m_listStrVarFanBy.AddRange(New String() {CStr(Language("SM_VarFanBy0")), _
                                             CStr(Language("SM_VarFanBy1"))})
  End Sub

End Class
