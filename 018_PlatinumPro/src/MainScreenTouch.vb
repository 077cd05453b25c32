' Serializes main-screen touch readings between conv_buf and a MainScreenTouchData instance, in
' the direction given by data_direction. CopyData selects a layout by Table_Version, and only
' version 1 is implemented, by CopyDataVer1. The arrays of m_structMainScreenTouch must be
' allocated by Initialize before copying.
Imports DalnoMex

Public Class MainScreenTouch
    Inherits cPlatinumProTable

    Protected m_structMainScreenTouch As MainScreenTouchData
    ''' <summary>
    ''' Element counts for the two history loops in CopyDataVer1; changing them changes how many
    ''' values are moved through the buffer.
    ''' </summary>
    Private LAST_10_DAYS As Byte = 10
    Private LAST_24_HOURS As Byte = 24

    Public Class MainScreenTouchData
        Public FeedConsumption As UInteger
        Public CurrentCfm As Single
        Public CfmPercentage As Int32
        Public NumOfBirdsInHouse As Int16
        Public livability As Int16
        Public Amonia As Int16
        Public Last10DaysAvgWeight() As Single
        Public Last24HrsAvgTemperature() As Single

        Public Sub New()
        End Sub
        Public Sub Initialize()
            ' ReDim bounds are inclusive, so these arrays get 11 and 25 elements, while the copy
            ' loops touch only indices 0 to 9 and 0 to 23.
            ReDim Last10DaysAvgWeight(10), Last24HrsAvgTemperature(24)
        End Sub
    End Class

    Public Sub New()
        If MemoryVersion >= 17 Then
            m_intTableCommandID = 238
        Else
            m_intTableCommandID = 238
        End If
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Any Table_Version other than 1 falls into Case Else, which copies nothing in either
        ' direction.
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
        End Select
    End Sub
    Public Sub CopyDataVer1(data_direction As DataDirection)

        Dim i As Byte
        Dim verIsf As Integer = 1

        ' The call order fixes the buffer layout: six scalars, then 10 weights, then 24
        ' temperatures, so reordering these calls shifts every later field.
        Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.FeedConsumption, data_direction, verIsf)
        Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.CurrentCfm, data_direction, verIsf)
        Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.CfmPercentage, data_direction, verIsf)
        Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.NumOfBirdsInHouse, data_direction, verIsf)
        Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.livability, data_direction, verIsf)
        Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.Amonia, data_direction, verIsf)

        For i = 0 To LAST_10_DAYS - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.Last10DaysAvgWeight(i), data_direction, verIsf)
        Next

        For i = 0 To LAST_24_HOURS - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structMainScreenTouch.Last24HrsAvgTemperature(i), data_direction, verIsf)
        Next

    End Sub


End Class
