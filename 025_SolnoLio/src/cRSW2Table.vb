' Holds the RSW2 feed settings as plain properties: whether feeding is by quantity, whether it
' cycles, and the RSW2 type. The other fields hold temperature, pressure, feed and relay values
' like those in cPlatinumPigsTable, but have no properties here, so only this class and derived
' classes can reach them. The grid overrides do nothing except PrepareGridForDisplay, which
' reports True.
Imports DalnoMex
Public Class cRSW2Table : Inherits cTable

#Region " MEMBERS "

    '
    ' MEMBERS
    Protected m_intSetTemperature As Short
    Protected m_snlZeroPressure As Single
    Protected m_snlTargetPressure As Single
    ''' <summary>
    ''' Created together with the object, so the list exists before anything is added.
    ''' </summary>
    Protected m_intArrayTemperatureSensors As New System.Collections.Generic.List(Of Int16)
    Protected m_snlArrayFeedInventory As Single()
    Protected m_enumArrayRelayStatus As RelayStatus()
    Protected m_arrayAnalogOutputs As Object()

    Protected m_boolArmControllerType As Boolean

    Protected _NofAnalogInputCards As Integer


    Protected m_boolRSW2Feed_By_Qty As Boolean
    Protected m_boolRSW2Feed_Cycle As Boolean
    Protected m_enumRSW2Type As RSW2_TYPES

#End Region

#Region " PROPERTIES "

    '
    ' PROPERTIES

    Public Property RSW2Feed_By_Qty() As Boolean
        Get
            Return m_boolRSW2Feed_By_Qty
        End Get
        Set(ByVal value As Boolean)
            m_boolRSW2Feed_By_Qty = value
        End Set
    End Property

    Public Property RSW2Feed_Cycle() As Boolean
        Get
            Return m_boolRSW2Feed_Cycle
        End Get
        Set(ByVal value As Boolean)
            m_boolRSW2Feed_Cycle = value
        End Set
    End Property

    Public Property RSW2Type() As RSW2_TYPES
        Get
            Return m_enumRSW2Type
        End Get
        Set(ByVal value As RSW2_TYPES)
            m_enumRSW2Type = value
        End Set
    End Property

#End Region

#Region " METHODS "
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Reports success unconditionally, though this class does no grid preparation.
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
    ''' <summary>
    ''' Does nothing by default, so length and data_direction have an effect only where a derived
    ''' class overrides it.
    ''' </summary>
    Public Overridable Sub Collect_CopyData(ByVal length As Int32, ByVal data_direction As DataDirection)
    End Sub
#End Region
End Class
