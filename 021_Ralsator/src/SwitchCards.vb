''' <summary>
''' Stores a type code byte for each of 16 switch card slots under table command 19. When
''' Table_Version is 1, CopyData exchanges the bytes with conv_buf and then rebuilds the base
''' class's emergency slot list from slots 7 and 8. The indexers turn the codes into a RelayCardType
''' or into language text, and ToArray returns them as strings.
''' </summary>
Public Class SwitchCards
    Inherits SolnoLio.cPlatinumTable

    Private switch_cards(15) As Byte

    Default Public ReadOnly Property Card_Index(ByVal index As Integer) As DalnoMex.RelayCardType
        Get
            ' Valid indexes are 1 to 16; any other index shows a message box and returns
            ' RelayCardType.None.
            If ((index > 0) And (index < 17)) Then
                Return switch_cards(index - 1)
            Else
                MessageBox.Show("No switch card " & index)
                Return DalnoMex.RelayCardType.None
            End If
        End Get
    End Property


    Public ReadOnly Property RelayType(card_number As Integer, relay_num As Integer) As String
        Get
            RelayType = ""

            ' card_number is 1-based and is not range-checked. Codes 1 and 2 map crosswise, to
            ' Type2 and Type1, and only code 3 looks at relay_num: code 3 with relay 4 gives
            ' Type5. Any unlisted code or relay number leaves the empty string.
            Select Case switch_cards(card_number - 1)
                Case 0
                    RelayType = Language.Item("PP_Switch_Card_Type0")
                Case 2
                    RelayType = Language.Item("PP_Switch_Card_Type1")
                Case 1
                    RelayType = Language.Item("PP_Switch_Card_Type2")
                Case 4
                    RelayType = Language.Item("PP_Switch_Card_Type3")
                Case 3
                    Select Case relay_num
                        Case 1, 3
                            RelayType = Language.Item("PP_Switch_Card_Type4")
                        Case 2, 4
                            RelayType = Language.Item("PP_Switch_Card_Type5")
                        Case 5
                            RelayType = Language.Item("PP_Switch_Card_Type6")
                    End Select
            End Select


        End Get
    End Property


    Public Sub New()
        m_intTableCommandID = 19
        ' Clearing here leaves the emergency slot list empty until the first CopyData.
        Me.m_intArrayEmergencyCardSlotLocation.Clear()
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer

        For i = 0 To 15
            DalnoMex.Utilities.ElementConverter(conv_buf, switch_cards(i), data_direction, i + 1)
        Next

        Me.m_intArrayEmergencyCardSlotLocation.Clear()

        ' Slot 7 is switch_cards(6) and slot 8 is switch_cards(7). Each slot is listed unless its
        ' code is 4, so codes 4 and 0 give a list holding only 8.
        If switch_cards(6) <> 4 Then
            Me.m_intArrayEmergencyCardSlotLocation.Add(7)
        End If
        If switch_cards(7) <> 4 Then
            Me.m_intArrayEmergencyCardSlotLocation.Add(8)
        End If

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Function ToArray() As String()
        Dim i As Integer
        Dim temp(15) As String

        For i = 0 To 15
            ' Each byte becomes its decimal text, so 4 gives "4".
            temp(i) = switch_cards(i)
        Next
        Return temp


    End Function

End Class
