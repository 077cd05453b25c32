' Holds five values (Set_Temperature, Tunnel_On, Tunnel_Off, Natural_On, Natural_Off) in
' m_structSTD and moves them between that structure and the inherited conv_buf through CopyData,
' for table version 1 only. The grid-related overrides leave the grid and the data table
' untouched, so nothing of this table is laid out, filled, validated or copied back from a grid.
Imports DalnoMex
Imports SolnoLio

Public Class STD
    Inherits cTable


#Region "Props"

    ''' <summary>
    ''' Backing store that CopyDataVer1 reads and writes, exposed to callers through STDData.
    ''' </summary>
    Friend m_structSTD As STD_Struct

    ''' <summary>
    ''' Contains the relevant values for the table (property)
    ''' </summary>
    Public Property STDData() As STD_Struct
        Get
            Return m_structSTD
        End Get
        Set(ByVal value As STD_Struct)
            m_structSTD = value
        End Set
    End Property

#End Region

    Public Sub New()

        'Set the relevant command number
        m_intTableCommandID = 28

    End Sub

#Region "Copy data"

    ''' <summary>
    ''' Copy data from boards to structure
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only table version 1 has a layout; for any other version CopyData leaves both the
        ' structure and conv_buf unchanged.
        If Me.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' data_index starts at 1 and the same variable is passed to every converter call below. If
        ' conv_buf is missing, it is created with m_intTotalTableDataSize + 1 bytes, because a VB
        ' array bound is the upper index (a size of 10 gives indices 0 to 10).
        Dim data_index As Integer = 1

        'RTM-1209 : sometimes the conversion buffer can be reduced
        If conv_buf Is Nothing Then conv_buf = New Byte(m_intTotalTableDataSize) {}

        ' The same five lines serve both data directions, so reading and writing share this order
        ' of fields.
        Utilities.ElementConverterA(Me.conv_buf, m_structSTD.Set_Temperature, data_direction, data_index)
        Utilities.ElementConverterA(Me.conv_buf, m_structSTD.Tunnel_On, data_direction, data_index)
        Utilities.ElementConverterA(Me.conv_buf, m_structSTD.Tunnel_Off, data_direction, data_index)
        Utilities.ElementConverterA(Me.conv_buf, m_structSTD.Natural_On, data_direction, data_index)
        Utilities.ElementConverterA(Me.conv_buf, m_structSTD.Natural_Off, data_direction, data_index)
    End Sub

#End Region

#Region "Display datagrid"

    ''' <summary>
    ''' Prepare dategridview columns - Adjust cells size
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Returns True without configuring any column; the overrides below for rows and columns,
        ' grid filling, struct update and validation are likewise empty.
        Return True

    End Function

#End Region

#Region "Set number of columns and rows"

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

#End Region

#Region "Update datagrid"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

#End Region

#Region "Update struct"

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                             ByRef dg_display As datagridDisplay, _
                            Optional ByRef AbortTransmit As Boolean = False)

    End Sub

#End Region

#Region "Cell validation"

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                                          ByRef dg_table As datagridTable)

    End Sub

#End Region

End Class
