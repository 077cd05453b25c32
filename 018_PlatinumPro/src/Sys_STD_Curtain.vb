' Holds one curtain settings record in m_structCurtain and exchanges it with the base class's
' conv_buf. StepsDelay, MinPosition and StepSizePercent are exposed as properties over the struct.
' CopyData passes the same three fields, in that order, to Utilities.ElementConverterA, using the
' direction the caller gives. The grid overrides return True or do nothing, so this class adds no
' grid handling of its own.
Imports DalnoMex

Public Class Sys_STD_Curtain
    Inherits cPlatinumProTable

    Sub New()
        m_intTableCommandID = 162
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub


    ''' <summary>
    ''' Public field shared by the properties and CopyData, so a value set through a property is the
    ''' one CopyData hands to the converter.
    ''' </summary>
    Public m_structCurtain As Sys_STD_Curtain_Struct

    Public Property StepsDelay As Short
        Get
            StepsDelay = m_structCurtain.StepsDelay
        End Get
        Set(value As Short)
            m_structCurtain.StepsDelay = value
        End Set
    End Property

    Public Property MinPosition As Byte
        Get
            MinPosition = m_structCurtain.MinPosition
        End Get
        Set(value As Byte)
            m_structCurtain.MinPosition = value
        End Set
    End Property

    Public Property StepSizePercent As Byte
        Get
            StepSizePercent = m_structCurtain.StepSizePercent
        End Get
        Set(value As Byte)
            m_structCurtain.StepSizePercent = value
        End Set
    End Property


    ''' <summary>
    ''' The call order sets the sequence in conv_buf: StepsDelay (Short), then MinPosition and
    ''' StepSizePercent (Bytes). Unlike the other two tables, there is no padding entry here.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim ELEMENT_ARRAY_SIZE As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structCurtain.StepsDelay, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structCurtain.MinPosition, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structCurtain.StepSizePercent, data_direction, ELEMENT_ARRAY_SIZE)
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
