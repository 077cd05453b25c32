' Holds the RSC2 type byte and its curve settings as plain get/set properties, with no validation
' or conversion. Every grid and copy override has an empty body, so calling them does nothing, and
' PrepareGridForDisplay returns False. m_enumCurveSelector has no property, so only this class and
' derived classes can reach it.
Imports DalnoMex
Public Class cRSC2Table : Inherits cTable

#Region " MEMBERS "

    '
    ' MEMBERS

    Protected m_enumCurveSelector As Integer
    ''' <summary>
    ''' A Byte rather than an enum, so any value from 0 to 255 is kept.
    ''' </summary>
    Protected m_enumRSC2Type As Byte
    Protected m_enumRSC2CurveType As RCS2Curve
    Protected m_enumRSC2CurveBreScale1 As RCS2CurveBre
    Protected m_enumRSC2CurveBreScale2 As RCS2CurveBre


#End Region

#Region " PROPERTIES "

    '
    ' PROPERTIES
    Public Property RSC2Type() As Byte
        Get
            Return m_enumRSC2Type
        End Get
        Set(ByVal value As Byte)
            m_enumRSC2Type = value
        End Set
    End Property
    Public Property RSC2CurveType() As RCS2Curve
        Get
            Return m_enumRSC2CurveType
        End Get
        Set(ByVal value As RCS2Curve)
            m_enumRSC2CurveType = value
        End Set
    End Property

    ''' <summary>
    ''' Scale 1 and scale 2 are separate values of the same curve enum; setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Property RSC2CurveTypeScale1() As RCS2CurveBre
        Get
            Return m_enumRSC2CurveBreScale1
        End Get
        Set(ByVal value As RCS2CurveBre)
            m_enumRSC2CurveBreScale1 = value
        End Set
    End Property

    Public Property RSC2CurveTypeScale2() As RCS2CurveBre
        Get
            Return m_enumRSC2CurveBreScale2
        End Get
        Set(ByVal value As RCS2CurveBre)
            m_enumRSC2CurveBreScale2 = value
        End Set
    End Property

#End Region

#Region " METHODS "

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    ''' <summary>
    ''' The empty body returns False, the default Boolean value, while cRSW2Table returns True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
    End Function
#End Region

End Class
