' Keeps one floor heater settings record for table command 236 and moves it between that record
' and the shared conversion buffer conv_buf. InitializeTable picks the record layout from
' Table_Version: version 1 holds two output temperature diffs, a response time and a mode byte,
' while version 2 drops the mode and adds diffs above and below heat. InitializeTable must run
' first, since it creates the record that the properties and CopyData reach through late binding.
Imports SolnoLio
Imports System.Runtime.InteropServices
Imports DalnoMex

Public Class Sys_FloorHeater
    Inherits cPlatinumProTable
#Region "Structures"
    Private Structure Sys_FloorHeaters_Struct
        Dim Low_Output_Temp_Diff As Single
        Dim High_Output_Temp_Diff As Single
        Dim ResponseTime As Short
        Dim Mode As Byte
    End Structure

    Private Structure Sys_FloorHeaters_Struct_Ver2
        Dim Low_Output_Temp_Diff As Single
        Dim High_Output_Temp_Diff As Single
        Dim Diff_Above_Heat As Single
        Dim Diff_Below_Heat As Single
        Dim ResponseTime As Short
    End Structure
#End Region
    ''' <summary>
    ''' Typed as Object so this one field can hold either layout. Member access on it is late bound,
    ''' so a property whose field is absent from the current layout fails at run time, for example
    ''' Mode under version 2 or DiffAboveHeat under version 1.
    ''' </summary>
    Private m_structFloorHeater As Object


    Public Sub New()
        m_intTableCommandID = 236
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case Table_Version
            Case 1
                m_structFloorHeater = New Sys_FloorHeaters_Struct
            Case 2
                m_structFloorHeater = New Sys_FloorHeaters_Struct_Ver2
        End Select
        ' Record size is measured on the layout just chosen, and the whole table is that single
        ' record. For any version other than 1 or 2, no record is created here.
        m_intRecordSize = sizeof(m_structFloorHeater)
        m_intTotalTableDataSize = m_intRecordSize
    End Sub

#Region "Properties"

    Public Property LowOutputTemperatureDiff() As Single
        Get
            Return m_structFloorHeater.Low_Output_Temp_Diff
        End Get
        Set(ByVal Value As Single)
            m_structFloorHeater.Low_Output_Temp_Diff = Value
        End Set
    End Property

    Public Property HighOutputTemperatureDiff() As Single
        Get
            Return m_structFloorHeater.High_Output_Temp_Diff
        End Get
        Set(ByVal Value As Single)
            m_structFloorHeater.High_Output_Temp_Diff = Value
        End Set
    End Property

    Public Property ResponseTime() As Short
        Get
            Return m_structFloorHeater.ResponseTime
        End Get
        Set(ByVal Value As Short)
            m_structFloorHeater.ResponseTime = Value
        End Set
    End Property

    Public Property Mode() As Byte
        Get
            Return m_structFloorHeater.Mode
        End Get
        Set(ByVal Value As Byte)
            m_structFloorHeater.Mode = Value
        End Set
    End Property

    Public Property DiffAboveHeat() As Single
        Get
            Return m_structFloorHeater.Diff_Above_Heat
        End Get
        Set(ByVal Value As Single)
            m_structFloorHeater.Diff_Above_Heat = Value
        End Set
    End Property

    Public Property DiffBelowHeat() As Single
        Get
            Return m_structFloorHeater.Diff_Below_Heat
        End Get
        Set(ByVal Value As Single)
            m_structFloorHeater.Diff_Below_Heat = Value
        End Set
    End Property

#End Region

#Region "CopyData"
    ''' <summary>
    ''' Dispatches on the same Table_Version that chose the layout in InitializeTable, so each
    ''' converter walks the record it was written for. Other versions copy nothing.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' Cursor into conv_buf, starting at 1 and handed to each call in turn. The calls follow
        ' the structure's field order, so reordering them changes the byte layout.
        Dim byt As Integer = 1
        Try
            ElementConverterA(conv_buf, m_structFloorHeater.Low_Output_Temp_Diff, data_direction, byt) 'N158
            ElementConverterA(conv_buf, m_structFloorHeater.High_Output_Temp_Diff, data_direction, byt) 'N159
            ElementConverterA(conv_buf, m_structFloorHeater.ResponseTime, data_direction, byt) 'N160-161
            ElementConverterA(conv_buf, m_structFloorHeater.Mode, data_direction, byt) 'N162
        Catch ex As Exception
            ' Any conversion failure is rethrown as a plain Exception that carries only this
            ' message.
            Throw New Exception("In Sys_VariabletFloorHeater CopyData")
        End Try
    End Sub

    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim byt As Integer = 1
        Try
            ElementConverterA(conv_buf, m_structFloorHeater.Low_Output_Temp_Diff, data_direction, byt) 'N178
            ElementConverterA(conv_buf, m_structFloorHeater.High_Output_Temp_Diff, data_direction, byt) 'N179
            ElementConverterA(conv_buf, m_structFloorHeater.Diff_Above_Heat, data_direction, byt) 'N180
            ElementConverterA(conv_buf, m_structFloorHeater.Diff_Below_Heat, data_direction, byt) 'N181
            ' Version 2 converts the four Single diffs before the Short response time, matching
            ' Sys_FloorHeaters_Struct_Ver2; there is no mode byte in this layout.
            ElementConverterA(conv_buf, m_structFloorHeater.ResponseTime, data_direction, byt) 'N182-183
        Catch ex As Exception
            Throw New Exception("In Sys_VariabletFloorHeater CopyData")
        End Try
    End Sub
#End Region
End Class
