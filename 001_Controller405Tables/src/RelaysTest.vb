' Extends the 4.03 relay test table to 80 relays, each reporting a measured current against low
' and high limits. CopyData walks conv_buf one record per relay and keeps the relay byte in
' _RelaysData. It builds a display text and background colour for each relay, then rebuilds
' _RelaysInfo through ConvertRawDataToInfoStruct. InitializeTable must run first, because CopyData
' indexes the alarm text list that it fills. The indexed properties take relay numbers starting at
' 1.
Imports System.Windows.Forms.DataGridViewContentAlignment
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class RelaysTest
    Inherits Controller_403_Tables.RelaysTest
    Private m_strListRelaysCurrentText As New List(Of String)
    Private m_strListAlarmText As New List(Of String)
    Private m_objCurrentBackround As New List(Of Drawing.Color)

    Public Sub New()
        MyBase.New()
        ' 81 bytes, indices 0 to 80. Slot 0 is converted like the rest but gets no display entry,
        ' so relays are numbered 1 to 80.
        Me._RelaysData = New Byte(80) {}
        ' 14 = relay byte (1) + enable byte (1) + current, low limit and high limit as Singles (4
        ' each).
        Me.m_intRecordSize = 14
    End Sub

    ''' <summary>
    ''' True when the relay's switch card type is current sense. Relay n is list entry n - 1.
    ''' </summary>
    Default Public ReadOnly Property IsCurrentRelays(ByVal index As Integer) As Boolean
        Get
            Return Me.m_enumListRelaySwitchCardType(index - 1) = SWITCHED_CARD_TYPE.CURRENT_SENSE
        End Get
    End Property

    ''' <summary>
    ''' Filled by CopyData. Reading before CopyData has run finds an empty list and throws.
    ''' </summary>
    Public ReadOnly Property RelayCurrent(ByVal index As Integer) As String
        Get
            index = index - 1

            Return Me.m_strListRelaysCurrentText(index)
        End Get
    End Property

    Public ReadOnly Property RelayCurrentBackround(ByVal index As Integer) As Drawing.Color
        Get
            index = index - 1

            Return Me.m_objCurrentBackround(index)
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        ' Indexed by the CheckValueLimit result. Entry 0 is empty text and adds no suffix, while 1
        ' and 2 add the low and high status text.
        Me.m_strListAlarmText.AddRange({"", Language("CurrentSenseRelayTestStatusLow"), Language("CurrentSenseRelayTestStatusHi")})
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim j As Integer = 1
        Dim CurrentData(Me._RelaysData.Length - 1) As Single
        Dim LowLim As Single
        Dim HiLim As Single
        Dim Enable As Byte
        Dim Bak As BelowMinOrOverMax
        ' Parallel to the alarm text list: white for 0, red for 1 and 2.
        Dim ItemsBakActual As List(Of Drawing.Color) = New List(Of Drawing.Color)({Drawing.Color.White, Drawing.Color.Red, Drawing.Color.Red})

        Me.m_strListRelaysCurrentText.Clear()
        Me.m_objCurrentBackround.Clear()

        Try
            For i = 0 To Me._RelaysData.Length - 1
                ' The same j goes to every call in this fixed field order, which must match the
                ' 14-byte record layout.
                ElementConverterA(conv_buf, Me._RelaysData(i), data_direction, j)
                ElementConverterA(conv_buf, Enable, data_direction, j)
                ElementConverterA(conv_buf, CurrentData(i), data_direction, j)
                ElementConverterA(conv_buf, LowLim, data_direction, j)
                ElementConverterA(conv_buf, HiLim, data_direction, j)

                ' Record 0 is still read so that the later records stay aligned.
                If (i > 0) Then
                    Bak = CheckValueLimit(CurrentData(i), LowLim, HiLim)

                    ' For example, a reading of 3.5 that CheckValueLimit flags as 2 becomes "3.5:
                    ' " plus the high status text, shown on red.
                    Me.m_strListRelaysCurrentText.Add(CurrentData(i))
                    If (Me.m_strListAlarmText(Bak) <> "") Then
                        Me.m_strListRelaysCurrentText(Me.m_strListRelaysCurrentText.Count - 1) &= ": " & Me.m_strListAlarmText(Bak)
                    End If

                    Me.m_objCurrentBackround.Add(ItemsBakActual(Bak))
                End If
            Next

            Me._RelaysInfo.Clear()
            Me.ConvertRawDataToInfoStruct()
        Catch ex As Exception
            Utilities.WriteErrorToFile("RelaysTest", "CopyData", CByte(Me.m_intControllerID), Me.m_intTableCommandID, ex.ToString)
            Throw ex
        End Try
    End Sub

    Protected Overrides Sub ConvertRawDataToInfoStruct()
        Dim i As Integer = 1
        ' There is one text per relay, so the layout stride is 1 and relay j reads layout slot (j
        ' - 1) * 1 + 1 = j.
        Dim AditionalText() As String = {"Low"}

        ' Each relay 1..80 adds one entry, from its byte's low nibble (status and NO bit), so relay
        ' n is entry n - 1 as the base's properties read it.
        For j As Integer = 1 To Me._RelaysData.Length - 1
            ' i starts at this relay's first layout slot.
            i = (j - 1) * AditionalText.Length + 1
            For Each Text As String In AditionalText
                Dim info As Relay_Info = Nothing

                Me.GetRelayInfo(Me._RelaysData(j), Text, info)
                ' A failed conversion or a layout slot out of range is ignored, and the entry is
                ' still added with the relay_function that GetRelayInfo left.
                Try
                    info.relay_function = CShort(Me._RelaysLayout(increase(i)))
                Catch ex As Exception
                End Try
                Me._RelaysInfo.Add(info)
            Next
        Next
    End Sub
End Class
