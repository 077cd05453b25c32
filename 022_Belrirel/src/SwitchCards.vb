' Keeps the type of each of eight switch cards as a byte, exchanged with conv_buf at positions 1
' to 8 for table version 1, and reads those bytes as RelayCardType values. The indexer and
' RelayType look up a card by its 1-based number. EmergencyCardExist checks only the last two
' cards, and ToArray exports the raw codes as strings.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities
Imports DalnoMex

Public Class SwitchCards
    Inherits cTable
    Dim switch_cards(7) As Byte

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 21
    End Sub

    Default Public ReadOnly Property CardsType(ByVal index As Integer) As RelayCardType
        Get
            ' Numbers outside 1 to 8 show a message box and return No_Card instead of throwing.
            If index > 0 And index < 9 Then
                Return switch_cards(index - 1)
            Else
                MessageBox.Show("No switch card " & index)
                Return RelayCardType.No_Card
            End If
        End Get
    End Property

    Public ReadOnly Property EmergencyCardExist() As Boolean
        Get
            ' Only cards 7 and 8 (array slots 6 and 7) count here; either one being Heating is
            ' enough.
            Return switch_cards(6) = RelayCardType.Heating Or switch_cards(7) = RelayCardType.Heating
        End Get
    End Property

    'Note that index is the card number and not the index ( index = card number - 1 )
    ' Relya num is the index number and not the relay number ( relay number = relay index + 1 )
    Public ReadOnly Property RelayType(ByVal card_number As Integer, ByVal relay_num As Integer) As String
        Get
            ' card_number is used without a range check, so only 1 to 8 avoid an index exception.
            Select Case switch_cards(card_number - 1)
                Case RelayCardType.No_Card
                    Return Language("PPE_Switch_Card_Type0")
                Case RelayCardType.Cooling
                    Return Language("PPE_Switch_Card_Type1")
                Case RelayCardType.Humidity
                    Return Language("PPE_Switch_Card_Type2")
                Case RelayCardType.Heating
                    Return Language("PPE_Switch_Card_Type3")
                Case RelayCardType.Stage_Relay
                    ' Stage relay cards label relays by position: 1 and 3 share one label, 2 and 4
                    ' another, and 5 a third. Any other relay_num, like an unknown card type,
                    ' falls through to the empty string.
                    Select Case relay_num
                        Case 1, 3
                            Return Language("PPE_Switch_Card_Type4")
                        Case 2, 4
                            Return Language("PPE_Switch_Card_Type5")
                        Case 5
                            Return Language("PPE_Switch_Card_Type6")
                    End Select
            End Select
            Return ""
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer
        For index = 0 To 7
            ElementConverter(conv_buf, switch_cards(index), data_direction, index + 1)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function

    Public Overloads Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overloads Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overloads Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    Public Function ToArray() As String()
        Dim result(7) As String
        Dim i As Integer

        For i = 0 To 7
            ' Each byte becomes its decimal text, so a code of 3 gives "3", not the type's name.
            result(i) = switch_cards(i)
        Next i
        Return result
    End Function
End Class
