' Keeps one integer quantity per water meter for table command 258 and shows the quantities in a
' read-only grid with four columns. InitializeTable must run first, because it sizes the quantity
' array and builds the row labels from the group's maximum meter count. CopyData converts each
' meter value to or from conv_buf. The display methods then give each grid row a left and a right
' label/quantity pair.
Imports System.Windows.Forms
Imports DalnoMex

Public Class HK_WaterMeter
    Inherits cPlatinumProTable

    Protected m_structHK As HK_WaterMeter_Struct
    Protected Structure HK_WaterMeter_Struct
        Dim WaterMeter() As Integer
        Sub New(TotalWaterMeter As Integer)
            ' ReDim takes an upper bound, so N meters give indices 0 to N, while CopyData and the
            ' grid read only indices 0 to N-1.
            ReDim WaterMeter(TotalWaterMeter)
        End Sub
    End Structure
    Protected m_strListWaterMeter As New List(Of String)
    Public Sub New()
        m_intTableCommandID = 258
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_structHK = New HK_WaterMeter_Struct(m_objDevicesGroupsManager.MaxDevicesInGroup("WaterMeter", CType(0, TypeOfIO)))
        m_intRecordSize = struct_size
        ' Labels are numbered from 1 but list indices start at 0, so label i+1 is shown beside
        ' WaterMeter(i).
        For i As Short = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("WaterMeter", CType(0, TypeOfIO))
            m_strListWaterMeter.Add(Language("History_Water") & " " & i)
        Next
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The same from_ind variable is passed to every conversion call, and the calls run once
        ' per meter in index order.
        Dim from_ind As Integer = 1
        For ind As Integer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("WaterMeter", CType(0, TypeOfIO)) - 1
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structHK.WaterMeter(ind), data_direction, from_ind)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        ' Columns 0 and 1 form the left label/quantity pair and columns 2 and 3 the right pair,
        ' which matches how ConvertDataFromStructureToDataTable fills them.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_R_Layout1")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Sys_WaterAndFeed_Struct.Quantity")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_R_Layout1")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("Sys_WaterAndFeed_Struct.Quantity")
        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        ' Half the meter count, rounded up so an odd count keeps its last meter, e.g. 20 meters give 10 rows.
        m_intTableTotalRows = (m_objDevicesGroupsManager.MaxDevicesInGroup("WaterMeter", CType(0, TypeOfIO)) + 1) \ 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' With 5 meters, half is 3: rows 0 to 2 show meters 0 to 2 on the left, and rows 0 and 1
        ' show meters 3 and 4 on the right.
        Dim half As Integer = (m_strListWaterMeter.Count + 1) \ 2
        For i As Integer = 0 To half - 1
            dg_table(i, 0, -1) = m_strListWaterMeter(i)
            dg_table(i, 1, -1) = String.Format("{0:0}", m_structHK.WaterMeter(i))
            ' The right pair shows the second half of the meters; with an odd count the last row
            ' has no right pair.
            If i + half < m_strListWaterMeter.Count Then
                dg_table(i, 2, -1) = m_strListWaterMeter(i + half)
                dg_table(i, 3, -1) = String.Format("{0:0}", m_structHK.WaterMeter(i + half))
            End If
        Next
    End Sub
End Class
