Imports DalnoMex.Utilities
Imports DalnoMex
Imports System.Windows.Forms

''' <summary>
''' House dimensions (table 69, the free number beside FanAirCapacity's 68; no file names one):
''' center height, side height and house width, one Single each, in the order of
''' DalnoMex.HouseDimention. The total area is worked out from them (a rectangle under a gable
''' roof) and shown as a fourth, read-only row. LevelsOfVentilation divides the fans' air
''' capacity by GetArea for the wind chill.
''' </summary>
Public Class HouseDimensions
    Inherits SolnoLio.cTable

    Private m_sngDimension(HouseDimention.BaseLength) As Single
    Private m_frmForm As Form

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 69
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' The form the table is shown for; FarmNet hands in its main window.
    ''' </summary>
    Public Property SetForm() As Form
        Get
            Return m_frmForm
        End Get
        Set(ByVal value As Form)
            m_frmForm = value
        End Set
    End Property

    ''' <summary>
    ''' Width times the mean of center and side height: for example width 40, center 12 and side 8
    ''' give 400.
    ''' </summary>
    Public ReadOnly Property GetArea() As Single
        Get
            Return m_sngDimension(HouseDimention.BaseLength) * (m_sngDimension(HouseDimention.CenterHigh) + m_sngDimension(HouseDimention.SecondHigh)) / 2
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim conv_offset As Integer = 1

        For i = 0 To m_sngDimension.Length - 1
            ElementConverter(conv_buf, m_sngDimension(i), data_direction, conv_offset, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.CaptionText = m_strTableCaption
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Rows(HouseDimention.TotalArea).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = HouseDimention.TotalArea + 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row As Integer
        For row = 0 To m_sngDimension.Length - 1
            dg_table(row, 0) = Language("PPE_House_Dimension" & row)
            dg_table(row, 1) = m_sngDimension(row)
        Next
        dg_table(HouseDimention.TotalArea, 0) = Language("PPE_House_Dimension" & CInt(HouseDimention.TotalArea))
        dg_table(HouseDimention.TotalArea, 1) = GetArea
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim row As Integer
        For row = 0 To m_sngDimension.Length - 1
            m_sngDimension(row) = CSng(dg_table(row, 1))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim intMin As Object = 0
        Dim intMax As Object = 999

        Dim strTempCheckNum As Object = dg_table(row_num, col_num)
        If strTempCheckNum.ToString = "" OrElse Not CheckMinus(strTempCheckNum) OrElse Not IsNumeric(strTempCheckNum) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If Not CheckMinMaxValue(strTempCheckNum, intMin, intMax) Then
            ShowMinMaxMsg(Language.Item("PPE_Message3"), intMin, intMax)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = strTempCheckNum
        ' The area row follows the edited dimensions.
        dg_table(HouseDimention.TotalArea, 1) = CSng(dg_table(HouseDimention.BaseLength, 1)) * (CSng(dg_table(HouseDimention.CenterHigh, 1)) + CSng(dg_table(HouseDimention.SecondHigh, 1))) / 2
    End Sub

End Class
