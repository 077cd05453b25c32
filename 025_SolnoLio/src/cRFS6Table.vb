' Stores RFS6Type and Lines_Qty, while each table operation it overrides has an empty body, except
' PrepareGridForDisplay, which only returns True. The other protected fields have no properties
' here, so only derived classes can read or set them.
Imports DalnoMex
Public Class cRFS6Table
    Inherits cTable
#Region " Properties "
    Protected m_intSetTemperature As Short

    Protected m_snlZeroPressure As Single


    Protected m_snlTargetPressure As Single
    Protected m_intArrayTemperatureSensors As New List(Of Short)

    Protected m_snlArrayFeedInventory() As Single

    Protected m_enumArrayRelayStatus() As RelayStatus

    Protected m_arrayAnalogOutputs() As Object


    Protected m_boolArmControllerType As Boolean


    Protected _NofAnalogInputCards As Integer


    Protected m_boolFeedCycleInCycle As Boolean
    Protected m_enumCurveSelector As Integer

    Protected m_enumRFS6Type As Byte
    Protected m_ByteRFS6LineQty As Byte


#End Region ' !--- Properties ---!

    Public Property RFS6Type As Byte
        Get
            Return m_enumRFS6Type
        End Get
        Set(ByVal Value As Byte)
            m_enumRFS6Type = Value
        End Set
    End Property

    Public Property Lines_Qty() As Byte
        Get
            Return m_ByteRFS6LineQty
        End Get
        Set(ByVal Value As Byte)
            m_ByteRFS6LineQty = Value
        End Set
    End Property

    '--------------------------------------------------
    ' !-- Public & Protected Functions/Methods       --!
    '--------------------------------------------------

    Public Overrides Sub CopyData(data_direction As DataDirection)
    End Sub

    ''' <summary>
    ''' Reports success without touching the grid, so callers carry on as if the grid were prepared.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub

    ''' <summary>
    ''' AbortTransmit is never set here, so the caller's value comes back unchanged.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer,
                                         ByRef dg_table As datagridTable)
    End Sub

#Region "backup 12-9-2013"
    ''' <summary>
    ''' Overridable with an empty body, so a call does nothing unless a derived class overrides it.
    ''' </summary>
    Public Overridable Sub Collect_CopyData(ByVal length As Integer, ByVal data_direction As DataDirection)
    End Sub

#End Region

End Class
