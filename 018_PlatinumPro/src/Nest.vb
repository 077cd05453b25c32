' Edits a table of nest settings in which each row holds two time/duration pairs, shown in the
' grid as row number, time, duration, time, duration. InitializeTable takes the row count from the
' device-group manager, and SetRowsAndColsNum sizes the grid from it.
' ConvertDataFromStructureToDataTable fills the grid from the Nests array, and UpdateStruct writes
' the user's edits back into it. CopyData moves the same array to or from conv_buf in the
' direction given.
Imports DalnoMex

Public Class Nest
  Inherits cPlatinumProTable


  ''' <summary>
  ''' The first index is the row; the second picks one of the row's two time/duration pairs (grid
  ''' columns 1-2 and 3-4).
  ''' </summary>
  Private Nests(3, 1) As Nest_Struct
  Private m_intTotalConnectedNest As Byte
  Private m_intMaxNest As Byte
  Private m_listNest As New List(Of Short)

  Structure Nest_Struct
    Dim Nest_time As Integer
    Dim Nest_duration As Short
    Dim Dummy As Short
  End Structure

  Public Sub New()
    m_intTableCommandID = 75
    _ShowColumnsHeader = True
    enable_send_to = True
    M_boolReadTableSizeFromController = True
  End Sub
  Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
    MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    m_intTotalConnectedNest = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("NestOpen", DalnoMex.CARD_KIND.RULMAN_XIO)
    ' The row count comes from the NestOpen group's output maximum. Until this runs it stays 0,
    ' and every row loop below does nothing.
    m_intMaxNest = m_objDevicesGroupsManager.MaxDevicesInGroup("NestOpen", DalnoMex.TypeOfIO.OUTPUT_TYPE)

  End Sub

  Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

    Dim count As Integer = 0
    Dim Add As Integer = 1

    ' The buffer is grouped by field, not by row: every time (row by row, pair 0 then pair 1),
    ' then every duration, then every Dummy. With two rows, that is four times, four durations and
    ' four Dummy values.
    For I = 0 To m_intMaxNest - 1

      Utilities.ElementConverterA(conv_buf, Nests(I, 0).Nest_time, data_direction, Add)
      Utilities.ElementConverterA(conv_buf, Nests(I, 1).Nest_time, data_direction, Add)

    Next

    For I = 0 To m_intMaxNest - 1

      Utilities.ElementConverterA(conv_buf, Nests(I, 0).Nest_duration, data_direction, Add)
      Utilities.ElementConverterA(conv_buf, Nests(I, 1).Nest_duration, data_direction, Add)
    Next

    For I = 0 To m_intMaxNest - 1

      Utilities.ElementConverterA(conv_buf, Nests(I, 0).Dummy, data_direction, Add)
      Utilities.ElementConverterA(conv_buf, Nests(I, 1).Dummy, data_direction, Add)
    Next

  End Sub

  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Nest0")
    dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Nest1")
    dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Nest2")
    dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Nest3")
    dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_Nest4")


    Dim icol As Integer
    For icol = 0 To m_intTableTotalColumns - 1
      dg_display.ColumnAlignment(icol) = DataGridViewContentAlignment.MiddleCenter
    Next

    dg_display.ColumnFormat(0) = "{0:0}"
    ' In a custom numeric format ':' is literal, so a numeric cell holding 930 shows as 09:30.
    dg_display.ColumnFormat(1) = "{0:00:00}"
    dg_display.ColumnFormat(3) = "{0:00:00}"
    dg_display.ColumnFormat(2) = "{0:0}"
    dg_display.ColumnFormat(4) = "{0:0}"

    Return True
  End Function

  Public Overrides Sub SetRowsAndColsNum()
    ' Rows follow m_intMaxNest, so InitializeTable must have run before this is called.
    m_intTableTotalRows = m_intMaxNest
    m_intTableTotalColumns = 5
  End Sub

  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    ' ***    Copies data from the structure to the data table    ***

    ' *** Copies data from the structure to the data-table same for every option ***
    Dim icount As Integer

    For icount = 0 To m_intTableTotalRows - 1

      ' Column 0 is only a 1-based row label; UpdateStruct never reads it back.
      dg_table.AddData(icount + 1, icount, 0)
      dg_table.AddData(Utilities.FromNumToTime(Nests(icount, 0).Nest_time), icount, 1)
      dg_table.AddData(Nests(icount, 0).Nest_duration, icount, 2)
      dg_table.AddData(Utilities.FromNumToTime(Nests(icount, 1).Nest_time), icount, 3)
      dg_table.AddData(Nests(icount, 1).Nest_duration, icount, 4)


    Next


    MyBase.UpdateHelpArray(dg_table)

  End Sub

  Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    For icount = 0 To m_intTableTotalRows - 1

      ' This mirrors the column mapping used when filling the grid. Dummy is not changed here, so
      ' CopyData sends whatever it last held.
      Nests(icount, 0).Nest_time = Utilities.FromTimeToNum(dg_table(icount, 1))
      Nests(icount, 0).Nest_duration = dg_table(icount, 2)
      Nests(icount, 1).Nest_time = Utilities.FromTimeToNum(dg_table(icount, 3))
      Nests(icount, 1).Nest_duration = dg_table(icount, 4)


    Next

  End Sub

End Class
