' Holds three heater-cycle settings (a low difference, a high difference and a minimum on-time) in
' a private structure, exposes them as read/write properties, and moves them between that
' structure and the shared conversion buffer. InitializeTable must run before the table's sizes
' are used: it calls the base setup, replaces the structure with a fresh one and derives the
' record and total sizes from it. CopyData picks a layout by Table_Version, and version 1 converts
' the three values in the fixed order LowDiff, HighDiff, MinOnTime.
Imports DalnoMex
Imports System.Runtime.InteropServices


Public Class Sys_CycleHeaters
    Inherits cPlatinumProTable

#Region " Sys_CycleHeaters_Struct "

    Private m_structCycleHeaters
    Private Structure Sys_CycleHeaters_Struct
        Dim LowDiff As Single
        Dim HighDiff As Single
        Dim MinOnTime As Integer
    End Structure

#End Region

    Public Property Low_Diff() As Single
        Get
            Return m_structCycleHeaters.LowDiff
        End Get
        Set(ByVal Value As Single)
            m_structCycleHeaters.LowDiff = Value
        End Set
    End Property

    Public Property High_Diff() As Single
        Get
            Return m_structCycleHeaters.HighDiff
        End Get
        Set(ByVal Value As Single)
            m_structCycleHeaters.HighDiff = Value
        End Set
    End Property

     ''' <summary>
     ''' Table command 98 and sending are set at construction, before InitializeTable runs.
     ''' </summary>
     Public Sub New()
         m_intTableCommandID = 98
         enable_send_to = True
     End Sub

     
     Public Property Min_On_Time() As Integer
        Get
            Return m_structCycleHeaters.MinOnTime
        End Get
        Set(ByVal Value As Integer)
            m_structCycleHeaters.MinOnTime = Value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The fresh structure resets all three values to zero, and the size below is measured on
        ' it.
        m_structCycleHeaters = New Sys_CycleHeaters_Struct
        m_intRecordSize = Utilities.sizeof(m_structCycleHeaters)
        ' The table holds exactly one record, so the total size equals the record size.
        m_intTotalTableDataSize = m_intRecordSize

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 has a layout, so any other version copies nothing and leaves both the
        ' buffer and the structure unchanged.
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The same bit_num variable goes into every converter call, starting at 1.
        Dim bit_num As Integer = 1

        Try
            Utilities.ElementConverterA(conv_buf, m_structCycleHeaters.LowDiff, data_direction, bit_num)
            Utilities.ElementConverterA(conv_buf, m_structCycleHeaters.HighDiff, data_direction, bit_num)
            Utilities.ElementConverterA(conv_buf, m_structCycleHeaters.MinOnTime, data_direction, bit_num)
        Catch ex As Exception
            ' A failure in any converter call is replaced by this message alone, and the caught
            ' exception is not attached.
            Throw New Exception("In Sys_CycleHeaters CopyData")
        End Try

    End Sub

End Class
