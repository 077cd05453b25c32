Option Strict Off
Imports SolnoLio
Imports DalnoMex
''' <summary>
''' House dimensions: the centre height, the second (side) height, the base length and the total
''' area, stored as Singles in the order of DalnoMex.HouseDimention. LevelsOfVentilation divides
''' the fans' air capacity by GetArea to work out the wind chill of each level. The command number
''' (67, between FanAirCapacity 66 and SpeedFanLevels 68) is not named by the code.
''' </summary>
Public Class HouseDimensions
    Inherits SolnoLio.cPlatinumTable

    Dim house_dimensions(3) As Single
    Private m_frmSetForm As Form

    Sub New()
        MyBase.New
        m_intTableCommandID = 67
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' The area the air passes through, as the user set it.
    ''' </summary>
    Public ReadOnly Property GetArea As Single
        Get
            Return house_dimensions(HouseDimention.TotalArea)
        End Get
    End Property

    ''' <summary>
    ''' The form the table is shown on.
    ''' </summary>
    Public WriteOnly Property SetForm As Form
        Set(ByVal value As Form)
            m_frmSetForm = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim idx As Integer
        ' Four bytes per Single, in the order of HouseDimention.
        For idx = 0 To house_dimensions.Length - 1
            ElementConverter(conv_buf, house_dimensions(idx), data_direction, 1 + idx * 4)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0:0.0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = house_dimensions.Length
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To house_dimensions.Length - 1
            dg_table(i, 0) = Language("HouseDimention_" & CType(i, HouseDimention).ToString)
            dg_table(i, 1) = house_dimensions(i)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        For i = 0 To house_dimensions.Length - 1
            house_dimensions(i) = CSng(dg_table(i, 1))
        Next
    End Sub

    ''' <summary>
    ''' A dimension is a number, not negative; anything else gives back the last accepted value.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim value As Object = dg_table(row_num, col_num)
        If value.ToString = "" Or CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
