' Holds which feed bin, if any, each of four scale channels is assigned to, and reports through
' UpdateVariables whether at least one channel has a bin. CopyData moves the four values between
' conv_buf elements 1 to 4 and the array, recomputing SiloSelected each time. The grid shows one
' row per channel with a combo whose positions line up with m_listScaleLayount: NONE first, then
' FEED_BIN_1 to FEED_BIN_4. UpdateStruct turns each chosen position back into the enum value
' through that list.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports PlatinumPigs.modConsts
Public Class ScaleLayout
    Inherits cTable

    Private m_arrScaleLayout() As Installed_Scales_Pigs
    Private m_boolSiloSelected As Boolean
    ''' <summary>
    ''' Order must match the combo entries built in PrepareGridForDisplay: position 0 is NONE and
    ''' position 2 is FEED_BIN_2 (value 4).
    ''' </summary>
    Dim m_listScaleLayount As New List(Of Installed_Scales_Pigs)

    ''' <summary>
    ''' Indexes past the last channel (3) return NONE rather than failing.
    ''' </summary>
    Default Public ReadOnly Property Index(ByVal i As Integer) As Installed_Scales_Pigs
        Get
            If (i > m_arrScaleLayout.Length - 1) Then
                Index = Installed_Scales_Pigs.NONE
                Exit Property
            End If
            Index = m_arrScaleLayout(i)
        End Get
    End Property

    Sub New()
        MyBase.New()
        m_intTableCommandID = 56
        ' Four channels (indexes 0 to 3); the array length sets the grid's row count.
        m_arrScaleLayout = New Installed_Scales_Pigs(3) {}
        m_boolSiloSelected = False
        m_listScaleLayount.Add(Installed_Scales_Pigs.NONE)
        m_listScaleLayount.Add(Installed_Scales_Pigs.FEED_BIN_1)
        m_listScaleLayount.Add(Installed_Scales_Pigs.FEED_BIN_2)
        m_listScaleLayount.Add(Installed_Scales_Pigs.FEED_BIN_3)
        m_listScaleLayount.Add(Installed_Scales_Pigs.FEED_BIN_4)
    End Sub

    Public ReadOnly Property SiloSelected() As Boolean
        Get
            Return m_boolSiloSelected
        End Get
    End Property

#Region "Overrides"

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    ''' <summary>
    ''' On receive, tmp_par is filled by the converter from element i + 1; on send it first takes
    ''' the channel's enum value. Unlike the other methods here, an error is logged and then thrown
    ''' again.
    ''' </summary>
    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim tmp_par As Byte
        Try
            m_boolSiloSelected = False
            For i = 0 To m_arrScaleLayout.Length - 1
                If data_direction = DataDirection.SendDataFromPcToSPU3000 Then
                    tmp_par = CInt(m_arrScaleLayout(i))
                End If
                Utilities.ElementConverter(conv_buf, tmp_par, data_direction, i + 1)
                m_arrScaleLayout(i) = tmp_par
                ' Values above 2 are bins (3 to 6). The flag is cleared before the loop,
                ' so it is True only when some channel currently has a bin.
                If m_arrScaleLayout(i) > 2 Then
                    m_boolSiloSelected = True
                End If
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("SacleLayout", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
            Throw New Exception("In SacleLayout,CopyData" & vbCrLf & ex.ToString)
        End Try
    End Sub
    Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Try
            dg_display.TheDataGrid.Columns(IntruderScaleLayoutDgv.HeaderCol).HeaderText = Language.Item("PP_Channel")
            dg_display.TheDataGrid.Columns(IntruderScaleLayoutDgv.ValueCol).HeaderText = Language.Item("PP_Type")

            dg_display.ColumnAlignment(IntruderScaleLayoutDgv.ValueCol) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(IntruderScaleLayoutDgv.HeaderCol).ReadOnly = True
            dg_display.ColumnAlignment(IntruderScaleLayoutDgv.HeaderCol) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnPresentation(IntruderScaleLayoutDgv.ValueCol) = New DataGridViewComboBoxCell
            ' Every row gets the same five entries. The label keys are built from the enum names,
            ' e.g. PP_ScaleLayoutCombo_FEED_BIN_1, and the loop runs over values 3 to 6.
            For i = 0 To m_intTableTotalRows - 1
                dg_display.ComboCellList(i, IntruderScaleLayoutDgv.ValueCol) = Language.Item("PP_ScaleLayoutCombo_" & Installed_Scales_Pigs.NONE.ToString)
                For j As Installed_Scales_Pigs = Installed_Scales_Pigs.FEED_BIN_1 To Installed_Scales_Pigs.FEED_BIN_4
                    dg_display.ComboCellList(i, IntruderScaleLayoutDgv.ValueCol) = Language.Item("PP_ScaleLayoutCombo_" & j.ToString)
                Next
            Next
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("SacleLayout", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try
    End Function
    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = IntruderScaleLayoutDgv.GridColumnCount
        m_intTableTotalRows = m_arrScaleLayout.Length
    End Sub
    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Try
            For i = 0 To m_intTableTotalRows - 1
                ' Channels are shown numbered from 1, so row 0 is channel 1.
                dg_table(i, IntruderScaleLayoutDgv.HeaderCol) = i + 1
                dg_table(i, IntruderScaleLayoutDgv.ValueCol) = Language.Item("PP_ScaleLayoutCombo_" & m_arrScaleLayout(i).ToString)
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("SacleLayout", "ConvertDataFromStructureToDataTable", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        ' The display cell holds the combo position (0 to 4), which the list turns into NONE or a
        ' FEED_BIN value. AbortTransmit is never set, so the data is always sent.
        For i = 0 To m_intTableTotalRows - 1
            m_arrScaleLayout(i) = m_listScaleLayount.Item(dg_display(i, IntruderScaleLayoutDgv.ValueCol))
        Next
    End Sub
    ''' <summary>
    ''' No checks: each value cell is a combo limited to the five listed choices.
    ''' </summary>
    Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

    Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Reports the flag from the last CopyData, not from grid edits that have not been copied
        ' yet.
        VariablesList.Add(m_boolSiloSelected)
    End Sub

#End Region

End Class
