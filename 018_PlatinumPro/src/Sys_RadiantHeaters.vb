' Holds one radiant-heater settings record in m_structRadiantHeaters and exchanges it with the
' base class's conv_buf. The properties read and write the struct fields directly, and CopyData
' passes each field in a fixed order to Utilities.ElementConverterA, using the direction the
' caller gives. The grid overrides do no work, so the values are reached only through the
' properties and CopyData.
Imports DalnoMex

Public Class Sys_RadiantHeaters
    Inherits cPlatinumProTable
    Sub New()
        m_intTableCommandID = 102
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Public field shared by the properties and CopyData, so a value set through a property is the
    ''' one CopyData hands to the converter.
    ''' </summary>
    Public m_structRadiantHeaters As Sys_RadiantHeaters_Struct

    Public Property Ignition_Rad_Time As Byte
        Get
            Ignition_Rad_Time = m_structRadiantHeaters.Ignition_Rad_Time
        End Get
        Set(value As Byte)
            m_structRadiantHeaters.Ignition_Rad_Time = value
        End Set
    End Property

    Public Property Rad_Diff As Single
        Get
            Rad_Diff = m_structRadiantHeaters.Rad_Diff
        End Get
        Set(value As Single)
            m_structRadiantHeaters.Rad_Diff = value
        End Set
    End Property

    Public Property High_Rad_Diff As Single
        Get
            High_Rad_Diff = m_structRadiantHeaters.High_Rad_Diff
        End Get
        Set(value As Single)
            m_structRadiantHeaters.High_Rad_Diff = value
        End Set
    End Property

    ''' <summary>
    ''' Each call passes one field, with an element count of 1, on the same conv_buf, so the order
    ''' of the calls fixes which part of the buffer each field is paired with.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim ELEMENT_ARRAY_SIZE As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structRadiantHeaters.Ignition_Rad_Time, data_direction, ELEMENT_ARRAY_SIZE)
        ' Dummy has no property but keeps its place between Ignition_Rad_Time and Rad_Diff, and
        ' dropping this call would shift both Single fields.
        Utilities.ElementConverterA(conv_buf, m_structRadiantHeaters.Dummy, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structRadiantHeaters.Rad_Diff, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structRadiantHeaters.High_Rad_Diff, data_direction, ELEMENT_ARRAY_SIZE)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

End Class
