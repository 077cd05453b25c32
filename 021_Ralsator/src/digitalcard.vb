''' <summary>
''' Keeps two digital card bytes for table command 21, with column headers shown. InitializeTable
''' raises Table_Version to 8 when PlatinumVersion301AndUp is set. CopyData then picks the layout:
''' version 1 exchanges both bytes with conv_buf, and any other version exchanges only the first.
''' </summary>
Public Class DigitalCard
    Inherits SolnoLio.cPlatinumTable

    Private Const ARRAY_SIZE As Int16 = 2
    Private digital_cards(ARRAY_SIZE - 1) As Byte
    Public Sub New()
        m_intTableCommandID = 21
        _ShowColumnsHeader = True
    End Sub
    Default Public ReadOnly Property Card(ByVal index As Integer) As Byte
        Get
            ' The index is 0-based and unchecked; only 0 and 1 exist.
            Return digital_cards(index)
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This runs after the base call, so 8 is the value CopyData later sees.
        If MyClass.PlatinumVersion301AndUp Then
            Table_Version = 8
        End If
    End Sub

    Public Overrides Function ReadRelatedTables() As Boolean
        ' The base result is ignored; this always returns True.
        MyBase.ReadRelatedTables(True)
        Return True
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        Else
            CopyDataVer8(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        DalnoMex.Utilities.ElementConverter(conv_buf, digital_cards(0), data_direction, 1)
        DalnoMex.Utilities.ElementConverter(conv_buf, digital_cards(1), data_direction, 2)
    End Sub

    Private Sub CopyDataVer8(ByVal data_direction As DalnoMex.DataDirection)

        DalnoMex.Utilities.ElementConverter(conv_buf, digital_cards(0), data_direction, 1)
        ' The second card is forced to 0 so it keeps no stale value from an earlier version 1
        ' copy.
        digital_cards(1) = 0

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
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

End Class
