' Packs a list of light dimmer IDs into the shared conversion buffer and reads it back. There are
' four slots, or ten when the memory version is above 21. Serial fills the list and starts the
' send.
Imports DalnoMex
Imports SolnoLio

Public Class LightDimmerComm
    Inherits cPlatinumProTable

    Private L_DIMMER_COMM As Byte
    Private m_listIntLightDimmerID As New List(Of Integer)

    Public Sub New()
        m_intTableCommandID = 237
        enable_send_to = True

    End Sub

    Public Property LightDimmers() As List(Of Integer)
        Set(ByVal value As List(Of Integer))
            m_listIntLightDimmerID = value
        End Set
        Get
            Return m_listIntLightDimmerID
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If m_intMemoryVersion > 21 Then
            L_DIMMER_COMM = 10
        Else
            L_DIMMER_COMM = 4
        End If

        Dim i As Integer = 1
        Dim l_dimmer_id As Integer

        ' Sending reads index ii, so the list must hold at least L_DIMMER_COMM entries. On
        ' receive, each decoded ID is appended to the list; for example, memory version 22 appends
        ' ten IDs.
        For ii As Byte = 0 To L_DIMMER_COMM - 1 Step 1
            If data_direction = DataDirection.send Then
                l_dimmer_id = m_listIntLightDimmerID(ii)
            End If
            Utilities.ElementConverterA(conv_buf, l_dimmer_id, data_direction, i)

            If data_direction = DataDirection.receive Then
                m_listIntLightDimmerID.Add(l_dimmer_id)
            End If
        Next


    End Sub
End Class
