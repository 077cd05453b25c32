''' <summary>
''' Reads the controller's seven version bytes and shows them as one row: a localized label and a
''' version string built from bytes 3 to 5. Unlike the test tables here, every step is gated on
''' Table_Version being 0. For any other version, PrepareGridForDisplay returns False. Column
''' headers are turned off in the constructor.
''' </summary>
Public Class TestDisplayVersion
    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' Seven bytes, indices 0 to 6, are read, but the display uses only 3, 4 and 5.
    ''' </summary>
    Private cVersion(6) As Byte

    Public Sub New()
        MyBase.New()
        MyBase.m_intTableCommandID = Tablesi.Version 'VERSION
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 0 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' A failing conversion leaves the loop early and keeps the remaining bytes at their
        ' earlier values, and the exception is dropped.
        Try
            Dim size As Integer = 1
            For i As Integer = 0 To 6
                DalnoMex.Utilities.ElementConverter(conv_buf, cVersion(i), data_direction, size, IsBigEndian)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim result As Boolean
        If Table_Version = 0 Then
            result = DisplayDataGridVer1(dg_display)
        End If
        Return result
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 0 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0, -1) = LangCollection("Ac2_Version_Row0")
        ' With bytes 2, 5 and 7 at indices 3, 4 and 5, this gives "2.05r07": the first byte as is,
        ' the other two padded to two digits.
        dg_table(0, 1, -1) = CStr(cVersion(3)) & "." & Format(cVersion(4), "00") & "r" & Format(cVersion(5), "00")
    End Sub
End Class
