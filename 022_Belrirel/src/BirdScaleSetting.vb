' Picks which bird-scale settings table is active when the table is created, and forwards the
' table's size and header queries to that table. CreateTable must run before any of the overridden
' properties are read, because they all go through _ActiveScaleSettingMode. The sexed table shows
' six rows: the begin and end time from ScaleTimes, its own two range bytes, and two reference
' weights from ScaleReference. Grid edits flow back through UpdateStruct into those three objects.
' TransmitData sends this table's bytes first, then the reference weight, then the times.
Imports System.Windows.Forms.DataGridViewContentAlignment

Public Class BirdScaleSetting
    Inherits cPlatinumTableFactoryWrapper

    ''' <summary>
    ''' The wrapper itself has enable_send_to set to False here, while BirdScaleSetting_SEXED sets
    ''' it to True in its own constructor.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 133
        Me._ShowColumnsHeader = False
        enable_send_to = False
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Declared without a type, so it holds the created table as Object and every property below is
    ''' resolved late-bound; it stays Nothing until CreateTable assigns it.
    ''' </summary>
    Private _ActiveScaleSettingMode


    Public Overrides ReadOnly Property TableTotalRows() As Integer
        Get
            Return _ActiveScaleSettingMode.TableTotalRows
        End Get
    End Property
    Public Overrides ReadOnly Property TableTotalColumns() As Integer
        Get
            Return _ActiveScaleSettingMode.TableTotalColumns
        End Get
    End Property
    Public Overrides ReadOnly Property ColumnsToDisplay() As Integer
        Get
            Return _ActiveScaleSettingMode.ColumnsToDisplay
        End Get
    End Property
    'This makes sure different scale modes maintain their table title (the device that displays the table
    Public Overrides ReadOnly Property ShowColumnsHeader() As Boolean
        Get
            Return _ActiveScaleSettingMode.ShowColumnsHeader
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Builds the concrete table that matches ScaleMode: MIXED gets BirdScaleSetting_MIXED, and
    ''' every other mode, including any value not listed, falls to BirdScaleSetting_SEXED.
    ''' </summary>
    Public Overrides Function CreateTable(ByVal TablePreferncesSet As Object) As SolnoLio.cTable
        InitializeTable(TablePreferncesSet, RelatedObjects)

        Select Case ScaleMode
            Case DalnoMex.ScaleMode.MIXED
                m_objActiveObject = CreateObjectReference("BirdScaleSetting_MIXED", False, True)
            Case Else
                m_objActiveObject = CreateObjectReference("BirdScaleSetting_SEXED", False, True)
        End Select

        ' Both fields end up pointing at the same object: m_objActiveObject is what the caller
        ' receives, and _ActiveScaleSettingMode is what the overridden properties read.
        _ActiveScaleSettingMode = m_objActiveObject
        Return m_objActiveObject
    End Function

End Class

Partial Public Class BirdScaleSetting_SEXED
    Inherits SolnoLio.cPlatinumTable


#Region "Structures"

    'TableID = 0x87, Revision: 4
    Private Structure BirdScale_Struct
        ''' <summary>
        ''' Two range bytes at indices 0 and 1. The array is Nothing until Initialize runs, which is
        ''' why the constructor calls it before any copy or grid update can touch Range.
        ''' </summary>
        Dim Range() As Byte
        Public Sub Initialize()
            ReDim Range(1)

        End Sub

    End Structure
#End Region

#Region "Variables"
    Private scale_sexed As BirdScale_Struct
    ''' <summary>
    ''' Child tables owned by this one. They are created on the first InitializeTable and reused
    ''' afterwards, and they supply grid rows 0, 1, 4 and 5.
    ''' </summary>
    Private m_objRefWeight As ScaleReference
    Private m_objScaleTimes As ScaleTimes

#End Region

    Public Sub New()
        m_intTableCommandID = 135
        Me._ShowColumnsHeader = False
        scale_sexed.Initialize()
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Passes Nothing instead of RelatedObjects to the base. It then creates each child only while
    ''' its field is still Nothing, so a second call keeps the existing children and their data.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, Nothing)

        If m_objScaleTimes Is Nothing Then
            m_objScaleTimes = CreateObjectReference("ScaleTimes", True, True)
        End If


        If m_objRefWeight Is Nothing Then
            m_objRefWeight = CreateObjectReference("ScaleReference", True, True)
        End If

    End Sub

    ''' <summary>
    ''' Sends this table first, then each child after refreshing that child's conversion buffer from
    ''' its structure. A child that is Nothing is skipped, and the first failure returns False
    ''' without sending whatever was still left.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        If MyBase.TransmitData(Primery, offset) = False Then Return False


        If Not m_objRefWeight Is Nothing Then
            m_objRefWeight.CopyData(DalnoMex.DataDirection.TO_CONVERT_BUFFER)
            If m_objRefWeight.TransmitData(Primery, offset) = False Then Return False
        End If

        If Not m_objScaleTimes Is Nothing Then
            m_objScaleTimes.CopyData(DalnoMex.DataDirection.TO_CONVERT_BUFFER)
            If m_objScaleTimes.TransmitData(Primery, offset) = False Then Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Only table version 6 is handled; for any other version the call does nothing and conv_buf is
    ''' neither filled nor read.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub

#Region "Transmit"
    ''' <summary>
    ''' Range(0) and then Range(1), one byte each, so this order fixes where they sit in the buffer
    ''' for both directions.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim element_to_convert As Integer = 1

        Try
            DalnoMex.Utilities.ElementConverter(conv_buf, scale_sexed.Range(0), data_direction, element_to_convert, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, scale_sexed.Range(1), data_direction, element_to_convert, IsBigEndian)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::CopyDataVer5")
        End Try

    End Sub

#End Region

#Region "Display"

    ''' <summary>
    ''' For any version other than 6 nothing is set up and the function returns the default False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 6 Then
            PrepareGridForDisplay = DisplayDataGridVer6(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' Rows 0 and 1 are the begin and end times, rows 2 and 3 the range bytes, and rows 4
            ' and 5 the reference weights.
            dg_display.RowFormat(0) = "{0:00:00}"
            dg_display.RowFormat(1) = "{0:00:00}"

            dg_display.RowFormat(2) = "{0:0}"
            dg_display.RowFormat(3) = "{0:0}"

            ' Weights show three decimals in kilograms and two in any other unit.
            If weight_unit = DalnoMex.WeightUnits.KILOGRAM Then
                dg_display.RowFormat(4) = "{0:0.000}"
                dg_display.RowFormat(5) = "{0:0.000}"
            Else
                dg_display.RowFormat(4) = "{0:0.00}"
                dg_display.RowFormat(5) = "{0:0.00}"
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::DisplayDataGrid5")
            GoTo lbl_exit
        End Try


' Reached both on success and after a caught exception, so version 6 always reports True here.
lbl_exit:
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Other versions leave the previous row and column counts as they were.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 6 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 6
        End If

    End Sub

#Region "convert data"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Try

            For i = 0 To m_intTableTotalRows - 1
                ' Row labels come from the keys PPE_Scale_Sexed0 to PPE_Scale_Sexed5, because the
                ' loop runs over m_intTableTotalRows, which is 6.
                dg_table(i, 0) = Language("PPE_Scale_Sexed" & i)
            Next

            dg_table(0, 1) = DalnoMex.Utilities.FromNumToTime(m_objScaleTimes.BeginTime)
            dg_table(1, 1) = DalnoMex.Utilities.FromNumToTime(m_objScaleTimes.EndTime)

            dg_table(2, 1) = scale_sexed.Range(0)
            dg_table(3, 1) = scale_sexed.Range(1)

            ' The reference weights are read through ScaleReference's default indexer and passed
            ' through WeightToView before display.
            dg_table(4, 1) = WeightToView(m_objRefWeight(0), False)
            dg_table(5, 1) = WeightToView(m_objRefWeight(1), False)

            ' Called only after all six value cells are filled, so it sees the complete table.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateDataGridVer5")
        End Try
    End Sub
#End Region

#Region "Update Structure"
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Reverses UpdateDataGridVer6 row by row. If one conversion throws, for example a range value
    ''' of 256 that cannot fit in a Byte, fields already assigned keep their new values and the
    ''' later ones keep their old values.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Try
            m_objScaleTimes.BeginTime = DalnoMex.Utilities.FromTimeToNum(dg_table(0, 1))
            m_objScaleTimes.EndTime = DalnoMex.Utilities.FromTimeToNum(dg_table(1, 1))

            scale_sexed.Range(0) = dg_table(2, 1)
            scale_sexed.Range(1) = dg_table(3, 1)

            m_objRefWeight(0) = WeightToTransmit(dg_table(4, 1))
            m_objRefWeight(1) = WeightToTransmit(dg_table(5, 1))


        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateStructVer2")
        End Try
    End Sub


    ''' <summary>
    ''' Only version 6 is dispatched; for any other version edits pass through unchecked.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version() = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        End If
    End Sub
#End Region

End Class
