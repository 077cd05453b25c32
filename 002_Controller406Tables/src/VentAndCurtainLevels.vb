' Builds the column layout of the vent-and-curtain level table from the enabled ventilation modes
' and the relays present in the layout, and gives each vent device a localized column header.
' SetRowsAndColsNum sets 30 rows and counts one Step column plus one column per present device.
' GetGridColumnHeaderString maps either relay of an open/close pair to the same header ending in
' (%).
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

Public Class VentAndCurtainLevels
    Inherits Controller_405_Tables.VentAndCurtainLevels

    Protected Overrides Function GetGridColumnHeaderString(ByVal device As Integer) As String

        Static j As Integer = 1
        ' changed back to static 02/02/2011 to match version with bug solution in 5.20b

        Dim columnString As String = ""

        Select Case device

            Case Relays.CURT1_Op,
                  Relays.CURT1_Cl

                columnString = Language("PP_Curtain") & " 1 " & " (%)"

            Case Relays.CURT2_Op,
                  Relays.CURT2_Cl

                columnString = Language("PP_Curtain") & " 2 " & " (%)"

            Case Relays.CURT3_Op,
                Relays.CURT3_Cl

                columnString = Language("PP_Curtain") & " 3 " & " (%)"

            Case Relays.CURT4_OP,
                Relays.CURT4_CL

                columnString = Language("PP_Curtain") & " 4 " & " (%)"

            Case Relays.TUNNEL_OP,
                 Relays.TUNNEL_CL

                columnString = Language("RelayCode_TUNNEL") & " (%)"

            Case Relays.ATTIC_OP,
                Relays.ATTIC_CL

                columnString = Language("Temp_Def_ATTIC") & " (%)"

            ' Both inlet relays share one header, matching the single inlet column that
            ' SetRowsAndColsNum allows.
            Case Relays.INLET_OP,
                Relays.INLET_OP_2

                columnString = Language("PP_Curtain_setup_S5") & " (%)"

            ' Any relay outside these pairs gets an empty header.
            Case Else
                columnString = ""

        End Select

        Return columnString

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 30
        m_intTableTotalColumns = 1  'Step 

        Dim VentDevicesList As New List(Of Relays)

        Dim NumOfInlets As Byte = 0
        Dim AddDevice As Boolean = False

        If m_enumMinimumVentilation = YES_NO.YES Then
            VentDevicesList.AddRange({Relays.INLET_OP, Relays.INLET_OP_2, Relays.ATTIC_OP})
        End If

        If m_enumNaturalVentilation = YES_NO.YES Then
            VentDevicesList.AddRange({Relays.CURT1_Op, Relays.CURT2_Op, Relays.CURT3_Op, Relays.CURT4_OP})
        End If

        If m_enumTunnelVentilation = YES_NO.YES Then
            VentDevicesList.AddRange({Relays.TUNNEL_OP})
        End If

        ' With side vents the tunnel relay is queued even when tunnel ventilation is off, and the
        ' Contains check keeps it from being counted twice.
        If m_objSysStaticPressure.SideVent = DalnoMex.SIDE_VENT.YES And Not VentDevicesList.Contains(Relays.TUNNEL_OP) Then
            VentDevicesList.AddRange({Relays.TUNNEL_OP})
        End If

        For Each device In VentDevicesList

            AddDevice = False

            If RelayExist(Me._RelaysLayout, device) Then

                ' Both inlet relays collapse into one column: if both exist, NumOfInlets goes to 1
                ' and then 2, and only the first one adds a column. For example, minimum
                ' ventilation with both inlets and the attic present gives 1 + 1 + 1 = 3 columns.
                If device = Relays.INLET_OP Or device = Relays.INLET_OP_2 Then

                    NumOfInlets += 1

                    If NumOfInlets = 1 Then
                        AddDevice = True
                    End If

                Else
                    AddDevice = True
                End If

                If AddDevice Then
                    Me.m_intTableTotalColumns += 1
                End If
            End If
        Next

    End Sub

End Class
