' Holds one 32-bit relay status word for its table command. For table version 1 it moves that word
' between conv_buf and Relays_Status, starting at byte 1; other versions copy nothing.
Imports DalnoMex
Imports DalnoMex.SharedComponents

Public Class RelaysStatus
    Inherits SolnoLio.cAC2000Table

	Public Relays_Status As UInt32

	Public Sub New()
		Me.m_intTableCommandID = Tablesi.RelaysStatus
	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
		Select Case Me.Table_Version
			Case 1
				CopyDataVer1(data_direction)
		End Select
	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
		Dim byte_pt As Integer = 1

		Try
			Utilities.ElementConverter(conv_buf, Me.Relays_Status, data_direction, byte_pt, IsBigEndian)
		Catch ex As Exception

		End Try
	End Sub
End Class
