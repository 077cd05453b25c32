' Shows the controller's setup record (ventilation mode, measurement units, growing zones,
' ventilation options, history resolution, wind speed unit and feed area) as a two-column grid of
' labels and values, and writes edits back for sending. InitializeTable first remaps the
' row-number fields for the table version, controller type and memory version, and every later
' step places or reads values through those fields. ConvertDataFromStructureToDataTable fills the
' grid from m_objProgramSetup, PrepareGridForDisplay turns value cells into translated combo
' lists, UpdateStruct copies selections back, and CopyDataForTransmit writes the structure field
' by field into conv_buf. Each step dispatches on Table_Version 1, 2 or 3.
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Column 0 of the grid holds translated labels and column 1 holds values. The class keeps only row
''' numbers and label lists of its own; the setup values live in the inherited m_objProgramSetup,
''' which every display, update and transmit step reads or writes directly.
''' </summary>
Public Class Setup
    Inherits PlatinumPro.cPlatinumProIOBaseTable

    ''' <summary>
    ''' Row of the ventilation mode value, 0 in every layout because no branch of InitializeTable
    ''' reassigns it. Its value cell is filled by ConvertDataFromStructureToDataTable with a
    ''' translated mode, locked and greyed by PrepareGridForDisplay, and never read back by
    ''' UpdateStruct, so VentMode is display only here.
    ''' </summary>
    Protected m_intVentilationModeRow As Byte = 0
    ''' <summary>
    ''' Temperature and static pressure rows (1 and 2) are also never remapped, so rows 0 to 2 are
    ''' the same for every version and controller type; only the rows from 3 upward move.
    ''' </summary>
    Protected m_intTemperatureUnitRow As Byte = 1
    Protected m_intStaticPressureUnitRow As Byte = 2
    ''' <summary>
    ''' The defaults from 3 to 10 are the version 1 layout. InitializeTable assigns the very same
    ''' numbers to PP_C and PP_3G in versions 2 and 3, so those types share this layout, which also
    ''' matches m_strListParamLanguage one for one (row 3 is labelled by the key at index 3, and so
    ''' on).
    ''' </summary>
    Protected m_intFanAirCapacityUnitRow As Byte = 3
    Protected m_intLengthUnitRow As Byte = 4
    Protected m_intWeightUnitRow As Byte = 5
    ''' <summary>
    ''' Default 6. The PG_PLUS_5 and PG_PLUS_17 layouts never assign this field, so there it keeps 6
    ''' and equals the weight row; the PG_PLUS branches of the other methods never touch the growing
    ''' zone row, so the two never meet.
    ''' </summary>
    Protected m_intGrowingZonesRow As Byte = 6
    Protected m_intMinimumVentRow As Byte = 7
    ''' <summary>
    ''' Default 8. For PP_3-family types below memory version 17 in table version 2, InitializeTable
    ''' leaves this at 8, the same number as the minimum-vent row; the matching below-17 branches
    ''' elsewhere neither fill nor read a natural ventilation value.
    ''' </summary>
    Protected m_intNaturalVentilationRow As Byte = 8
    Protected m_intTunnelRow As Byte = 9
    ''' <summary>
    ''' History resolution sits last in every layout: 10 by default, 11 when a wind speed row is
    ''' inserted at 3, and 12 when the feed area row is inserted at 11 as well.
    ''' </summary>
    Protected m_intHistoryResolutionRow As Byte = 10
    ''' <summary>
    ''' Starts at 10, the same as the history row default, but it is only used by the version 3
    ''' PP_3AC, PP_3AC_18, PP_3V_FLAT and PP_6 branches, after InitializeTable has moved it to 11
    ''' and history to 12.
    ''' </summary>
    Protected m_intFeedArea As Byte = 10
    ''' <summary>
    ''' No initializer, so it starts at 0, which is also the ventilation mode row. Every version 2
    ''' and 3 branch of InitializeTable sets it to 3 except PP_C and PP_3G; for those and for
    ''' version 1 it stays 0, and the Case Else branches test for 0 to skip the wind speed cell.
    ''' </summary>
    Protected m_intWindSpeedRow As Byte


    ''' <summary>
    ''' Label keys for version 1 layouts and, under the name m_strListParamLanguage_3G, the same
    ''' eleven keys serve PP_C and PP_3G. The list index is the grid row: key i is translated and
    ''' written to row i, column 0, so order must track the row fields above.
    ''' </summary>
    Protected m_strListParamLanguage As New List(Of String)(New String() { _
    "PP_Instl_Setup1",
    "PP_Instl_Setup2",
    "PP_Instl_Setup3",
    "PP_Instl_Setup4",
    "PP_Instl_Setup5",
    "PP_Instl_Setup6",
    "PP_Instl_Setup7",
    "PP_Instl_Setup8",
    "PP_Instl_Setup9",
    "PP_Instl_Setup10",
    "PP_Instl_Setup11" _
    })

    ''' <summary>
    ''' Labels for PG_PLUS_5 and PG_PLUS_17. Setup12 is placed at index 3 to label the wind speed
    ''' row and Setup7 is left out, since this layout has no growing zone row; rows 7 to 10 then
    ''' carry Setup8 to Setup11 for minimum vent, natural ventilation, tunnel and history
    ''' resolution. Eleven keys give eleven rows.
    ''' </summary>
    Protected m_strListParamLanguage_Pig As New List(Of String)(New String() { _
    "PP_Instl_Setup1",
    "PP_Instl_Setup2",
    "PP_Instl_Setup3",
    "PP_Instl_Setup12",
    "PP_Instl_Setup4",
    "PP_Instl_Setup5",
    "PP_Instl_Setup6",
    "PP_Instl_Setup8",
    "PP_Instl_Setup9",
    "PP_Instl_Setup10",
    "PP_Instl_Setup11" _
    })

    ''' <summary>
    ''' Twelve keys: Setup12 at index 3 plus all of Setup1 to Setup11, matching the layout with wind
    ''' speed at 3, growing zones at 7, natural ventilation at 9 and history at 11. Used for
    ''' PP_3-family types from memory version 17 in version 2, PP_3 and PP_3ACC in version 3, and
    ''' the Case Else branches of both.
    ''' </summary>
    Protected m_strListParamLanguage_ALL As New List(Of String)(New String() { _
     "PP_Instl_Setup1",
     "PP_Instl_Setup2",
     "PP_Instl_Setup3",
     "PP_Instl_Setup12",
     "PP_Instl_Setup4",
     "PP_Instl_Setup5",
     "PP_Instl_Setup6",
     "PP_Instl_Setup7",
     "PP_Instl_Setup8",
     "PP_Instl_Setup9",
     "PP_Instl_Setup10",
     "PP_Instl_Setup11" _
     })

    ''' <summary>
    ''' Same eleven keys in the same order as m_strListParamLanguage, with no wind speed label,
    ''' matching the PP_C and PP_3G layout where the fan air capacity row is 3.
    ''' </summary>
    Protected m_strListParamLanguage_3G As New List(Of String)(New String() {
    "PP_Instl_Setup1",
    "PP_Instl_Setup2",
    "PP_Instl_Setup3",
    "PP_Instl_Setup4",
    "PP_Instl_Setup5",
    "PP_Instl_Setup6",
    "PP_Instl_Setup7",
    "PP_Instl_Setup8",
    "PP_Instl_Setup9",
    "PP_Instl_Setup10",
    "PP_Instl_Setup11" _
   })

    ''' <summary>
    ''' Used for PP_3-family types below memory version 17 in version 2. Setup12 is at index 3 for
    ''' wind speed, but Setup9 is left out, so indices 9 and 10 carry Setup10 and Setup11 for the
    ''' tunnel row 9 and history row 10 of that layout, which has no natural ventilation row.
    ''' </summary>
    Protected m_strListParamLanguage_STD As New List(Of String)(New String() {
   "PP_Instl_Setup1",
   "PP_Instl_Setup2",
   "PP_Instl_Setup3",
   "PP_Instl_Setup12",
   "PP_Instl_Setup4",
   "PP_Instl_Setup5",
   "PP_Instl_Setup6",
   "PP_Instl_Setup7",
   "PP_Instl_Setup8",
   "PP_Instl_Setup10",
   "PP_Instl_Setup11" _
   })

    ''' <summary>
    ''' Thirteen keys for the version 3 PP_3AC group: the first eleven match
    ''' m_strListParamLanguage_ALL, then Setup13 at index 11 labels the feed area row and Setup11
    ''' moves to index 12 to label history resolution, keeping history as the last row.
    ''' </summary>
    Protected m_strListParamLanguage_BRE_PP6_16 As New List(Of String)(New String() {
  "PP_Instl_Setup1",
  "PP_Instl_Setup2",
  "PP_Instl_Setup3",
  "PP_Instl_Setup12",
  "PP_Instl_Setup4",
  "PP_Instl_Setup5",
  "PP_Instl_Setup6",
  "PP_Instl_Setup7",
  "PP_Instl_Setup8",
  "PP_Instl_Setup9",
  "PP_Instl_Setup10",
   "PP_Instl_Setup13",
  "PP_Instl_Setup11" _
  })

    ''' <summary>
    ''' Maps a row number to an action on the display grid; as a Dictionary it holds at most one
    ''' action per row, and adding a second action for the same key throws rather than replacing.
    ''' </summary>
    Protected m_listObjValidate As Dictionary(Of Short, Action(Of datagridDisplay)) = New Dictionary(Of Short, Action(Of datagridDisplay))()
    ''' <summary>
    ''' Row numbers kept unique and in ascending order; adding a row already present leaves the set
    ''' unchanged.
    ''' </summary>
    Protected m_listIntModifyRows As SortedSet(Of Short) = New SortedSet(Of Short)()

    ''' <summary>
    ''' Sets base-class table settings before any version is known. The first monitored data column
    ''' is 1 because column 0 only holds labels, the column header is hidden, and the change flag
    ''' starts false so a freshly built table is not treated as edited.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 49
        _ShowColumnsHeader = False   ' don't show columns header
        m_boolDataHasChange = False
        m_intRecordSize = 1
        m_intFirstDataColumnToMonitor = 1
    End Sub

    ''' <summary>
    ''' Must run before the grid is built: every other method places values, combos and reads
    ''' through the row fields assigned here, so these numbers decide where each setting appears.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The total data size is taken from the setup object itself, not counted from the bytes
        ' written by the CopyDataForTransmit routines.
        m_intTotalTableDataSize = m_objProgramSetup.ControllerSetupTableSize

        ' Labels come from list position while values and combos come from these fields, so moving
        ' a row number here without changing the matching label list would put a value beside the
        ' wrong label; the two must change together.
        Select Case MyBase.Table_Version

            ' Version 1 keeps the field defaults: no wind speed row (0), no feed area row, history
            ' at 10.
            Case 1

            Case 2
                Select Case MyBase.PlatinumType

                    ' PG_PLUS layout: wind speed is inserted at 3 and capacity, length and weight
                    ' each move down one, there is no growing zone row, and minimum vent, natural
                    ' ventilation, tunnel and history fill 7 to 10, eleven rows in all.
                    Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17
                        m_intWindSpeedRow = 3
                        m_intFanAirCapacityUnitRow = 4
                        m_intLengthUnitRow = 5
                        m_intWeightUnitRow = 6
                        m_intMinimumVentRow = 7
                        m_intNaturalVentilationRow = 8
                        m_intTunnelRow = 9
                        m_intHistoryResolutionRow = 10

                    Case ControllerType.PP_3, ControllerType.PP_3AC, _
                        ControllerType.PP_3ACC, ControllerType.PP_3V_FLAT

                        ' From memory version 17 the layout has a natural ventilation row at 9,
                        ' giving history at 11 and twelve rows. Below 17 (the Else) natural
                        ' ventilation is dropped, so tunnel moves up to 9 and history to 10,
                        ' eleven rows, as with m_strListParamLanguage_STD.
                        If m_intMemoryVersion >= 17 Then
                            m_intWindSpeedRow = 3
                            m_intFanAirCapacityUnitRow = 4
                            m_intLengthUnitRow = 5
                            m_intWeightUnitRow = 6
                            m_intGrowingZonesRow = 7
                            m_intMinimumVentRow = 8
                            m_intNaturalVentilationRow = 9
                            m_intTunnelRow = 10
                            m_intHistoryResolutionRow = 11
                        Else
                            m_intWindSpeedRow = 3
                            m_intFanAirCapacityUnitRow = 4
                            m_intLengthUnitRow = 5
                            m_intWeightUnitRow = 6
                            m_intGrowingZonesRow = 7
                            m_intMinimumVentRow = 8
                            m_intTunnelRow = 9
                            m_intHistoryResolutionRow = 10
                        End If

                    ' PP_C and PP_3G get no wind speed row, so capacity stays at 3 and every
                    ' number equals the field default; m_intWindSpeedRow is not assigned and stays
                    ' 0.
                    Case ControllerType.PP_C, ControllerType.PP_3G
                        m_intFanAirCapacityUnitRow = 3
                        m_intLengthUnitRow = 4
                        m_intWeightUnitRow = 5
                        m_intGrowingZonesRow = 6
                        m_intMinimumVentRow = 7
                        m_intNaturalVentilationRow = 8
                        m_intTunnelRow = 9
                        m_intHistoryResolutionRow = 10

                    ' Every other version 2 type, PP_3AC_18 and PP_6 included, uses the full
                    ' twelve-row layout with wind speed at 3 and history at 11.
                    Case Else
                        m_intWindSpeedRow = 3
                        m_intFanAirCapacityUnitRow = 4
                        m_intLengthUnitRow = 5
                        m_intWeightUnitRow = 6
                        m_intGrowingZonesRow = 7
                        m_intMinimumVentRow = 8
                        m_intNaturalVentilationRow = 9
                        m_intTunnelRow = 10
                        m_intHistoryResolutionRow = 11
                End Select


            ' Version 3 splits by controller type only; no branch here looks at the memory
            ' version.
            Case 3
                Select Case MyBase.PlatinumType
                    Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17
                        m_intWindSpeedRow = 3
                        m_intFanAirCapacityUnitRow = 4
                        m_intLengthUnitRow = 5
                        m_intWeightUnitRow = 6
                        m_intMinimumVentRow = 7
                        m_intNaturalVentilationRow = 8
                        m_intTunnelRow = 9
                        m_intHistoryResolutionRow = 10
                    ' PP_3 and PP_3ACC use the same twelve-row layout as the version 2 Case Else.
                    Case ControllerType.PP_3, ControllerType.PP_3ACC
                        m_intWindSpeedRow = 3
                        m_intFanAirCapacityUnitRow = 4
                        m_intLengthUnitRow = 5
                        m_intWeightUnitRow = 6
                        m_intGrowingZonesRow = 7
                        m_intMinimumVentRow = 8
                        m_intNaturalVentilationRow = 9
                        m_intTunnelRow = 10
                        m_intHistoryResolutionRow = 11
                    ' The PP_3AC group inserts the feed area at 11 after tunnel at 10 and pushes
                    ' history to 12, giving thirteen rows, which matches
                    ' m_strListParamLanguage_BRE_PP6_16 and the row count in SetRowsAndColsNum.
                    Case ControllerType.PP_3AC, ControllerType.PP_3AC_18, _
                        ControllerType.PP_3V_FLAT, ControllerType.PP_6
                        m_intWindSpeedRow = 3
                        m_intFanAirCapacityUnitRow = 4
                        m_intLengthUnitRow = 5
                        m_intWeightUnitRow = 6
                        m_intGrowingZonesRow = 7
                        m_intMinimumVentRow = 8
                        m_intNaturalVentilationRow = 9
                        m_intTunnelRow = 10
                        m_intFeedArea = 11
                        m_intHistoryResolutionRow = 12
                    ' Same as version 2: no wind speed row, so PP_C and PP_3G keep 0 and rely on
                    ' the Case Else guards in the other methods.
                    Case ControllerType.PP_C, ControllerType.PP_3G
                        m_intFanAirCapacityUnitRow = 3
                        m_intLengthUnitRow = 4
                        m_intWeightUnitRow = 5
                        m_intGrowingZonesRow = 6
                        m_intMinimumVentRow = 7
                        m_intNaturalVentilationRow = 8
                        m_intTunnelRow = 9
                        m_intHistoryResolutionRow = 10
                    Case Else
                        m_intWindSpeedRow = 3
                        m_intFanAirCapacityUnitRow = 4
                        m_intLengthUnitRow = 5
                        m_intWeightUnitRow = 6
                        m_intGrowingZonesRow = 7
                        m_intMinimumVentRow = 8
                        m_intNaturalVentilationRow = 9
                        m_intTunnelRow = 10
                        m_intHistoryResolutionRow = 11


                End Select

            ' Any other version keeps the defaults; none of the other methods has a branch for
            ' such a version, so nothing is displayed, updated or sent.
            Case Else

        End Select


    End Sub

    ''' <summary>
    ''' Chooses the serialiser for the table version; for a version other than 1 to 3 nothing is
    ''' written to conv_buf.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()


        Select Case Table_Version

            Case 1

                Call CopyDataForTransmitVer_1()
            Case 2
                Call CopyDataForTransmitVer_2()
            Case 3
                Call CopyDataForTransmitVer_3()


        End Select

    End Sub

    ''' <summary>
    ''' Writes ten single-byte fields into conv_buf with the shared index intDataIndex starting at
    ''' 1. The byte order differs from the grid row order: growing zone comes third and the length,
    ''' capacity and weight units follow history resolution, so reordering these calls changes which
    ''' value goes where in the buffer.
    ''' </summary>
    Protected Sub CopyDataForTransmitVer_1()

        Dim intDataIndex As Short = 1


        ElementConverterA(conv_buf, m_objProgramSetup.TemperatureUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [TempUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.PressureUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [PressureUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.GrowingZone, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  
        ElementConverterA(conv_buf, m_objProgramSetup.MinimumVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.NaturalVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.TunnelVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.HistoryResolution, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [CONTROLLER_HISTORY_RESULOTION]
        ElementConverterA(conv_buf, m_objProgramSetup.LengthUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [LenghUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.CapacityUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [CapcityUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.WeightUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [WeightUnits]

    End Sub

    ''' <summary>
    ''' The same ten fields in the same order as version 1, then SpeedUnit as the eleventh.
    ''' SpeedUnit is written for every controller type; for PP_C and PP_3G, whose wind speed row is
    ''' 0, UpdateStructVer_2 skips SpeedUnit, so the byte sent is whatever the structure already
    ''' held.
    ''' </summary>
    Protected Sub CopyDataForTransmitVer_2()

        Dim intDataIndex As Short = 1


        ElementConverterA(conv_buf, m_objProgramSetup.TemperatureUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [TempUnits]
        ' NaturalVentilation is sent for every type; for PP_3-family tables below memory version
        ' 17, UpdateStructVer_2 never assigns it, so the value sent is the one the structure
        ' already held.
        ElementConverterA(conv_buf, m_objProgramSetup.PressureUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [PressureUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.GrowingZone, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  
        ElementConverterA(conv_buf, m_objProgramSetup.MinimumVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.NaturalVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.TunnelVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.HistoryResolution, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [CONTROLLER_HISTORY_RESULOTION]
        ElementConverterA(conv_buf, m_objProgramSetup.LengthUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [LenghUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.CapacityUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [CapcityUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.WeightUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [WeightUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.SpeedUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [SpeedUnits]

    End Sub
    ''' <summary>
    ''' Version 2's eleven fields followed by FeedArea as the twelfth. FeedArea is written for every
    ''' controller type, but UpdateStructVer_3 only assigns it for PP_3AC, PP_3AC_18, PP_3V_FLAT and
    ''' PP_6; other types send the structure's existing value.
    ''' </summary>
    Protected Sub CopyDataForTransmitVer_3()

        Dim intDataIndex As Short = 1


        ElementConverterA(conv_buf, m_objProgramSetup.TemperatureUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [TempUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.PressureUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [PressureUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.GrowingZone, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  
        ElementConverterA(conv_buf, m_objProgramSetup.MinimumVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.NaturalVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.TunnelVentilation, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
        ElementConverterA(conv_buf, m_objProgramSetup.HistoryResolution, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [CONTROLLER_HISTORY_RESULOTION]
        ElementConverterA(conv_buf, m_objProgramSetup.LengthUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [LenghUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.CapacityUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [CapcityUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.WeightUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [WeightUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.SpeedUnit, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [SpeedUnits]
        ElementConverterA(conv_buf, m_objProgramSetup.FeedArea, DataDirection.StructureToBuffer, intDataIndex)	 ' byte  [YES_NO]
    End Sub

    ''' <summary>
    ''' Dispatches to the per-version routine and returns True in every case, ignoring the routine's
    ''' own result; for an unknown version the grid is left as it is.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Select Case Me.Table_Version

            Case 1
                Call PrepareGridForDisplayVer_1(dg_display)
            Case 2
                Call PrepareGridForDisplayVer_2(dg_display)
            Case 3
                Call PrepareGridForDisplayVer_3(dg_display)


        End Select

        Return True
    End Function

    ''' <summary>
    ''' Version 1 display setup: locks the label column, turns each value cell of rows 1 to 10
    ''' except natural ventilation into a combo box, locks the row 0 value, then appends the list
    ''' items to each combo at the same row and column 1.
    ''' </summary>
    Public Function PrepareGridForDisplayVer_1(ByVal dg_display As datagridDisplay) As Boolean

        Dim i As Integer

        ' description column read only
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' set each cell with the special type
        dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)
        dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)

        ' Description
        dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor
         
        ' Temp unit  ( c,f )
        For i = 0 To 1
            ' Items are appended in suffix order 0 and 1, so item position N matches the key
            ' suffix N that ConvertDataFromStructureToDataTable builds from the stored value; for
            ' example TemperatureUnit 1 shows the text of "PP_Temp_Unit1", the second item.
            dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
        Next

        Dim enumPressureUnit As PressureUnits
        ' The loop variable has the PressureUnits type and runs over the values 0 to 5, adding six
        ' translated pressure units in value order.
        For enumPressureUnit = 0 To 5
            dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
        Next
        For i = 0 To 1  ' Capacity unit
            ' Capacity, length and weight each get two items with suffixes 0 and 1, whatever their
            ' inline comments list.
            dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
        Next
        ' length  ( translation of mm,cm,m,inch,feet,yards )
        For i = 0 To 1
            dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
        Next
        ' weight 
        For i = 0 To 1
            dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
        Next
        ' min vent.   (YES  NO)
        For i = 0 To 1
            ' Minimum vent and tunnel share the two-item yes/no list keyed "PP_Yes_No0" and
            ' "PP_Yes_No1", the same keys ConvertDataFromStructureToDataTable uses for their
            ' stored values.
            dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
        Next
        '  Tunnel	  (YES  NO)
        For i = 0 To 1
            dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
        Next
        ' History resolution 
        For i = 0 To 13 - 1
            ' Thirteen history resolution entries, suffixes 0 to 12.
            dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
        Next

        For i = 1 To 4    ' growing zones
            ' Growing zone items are the plain digits "1" to "4", not translated keys. They match
            ' GrowingZone.ToString written by ConvertDataFromStructureToDataTable, and
            ' UpdateStruct converts this cell's text straight back to a number, so the stored
            ' value is the zone count itself, not an item position.
            dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
        Next


        Return True

    End Function



    ''' <summary>
    ''' Version 2 display setup, one branch per controller group. Each branch must create combos
    ''' only on rows that InitializeTable gave that group, because a row number used by two settings
    ''' would receive both lists.
    ''' </summary>
    Public Function PrepareGridForDisplayVer_2(ByVal dg_display As datagridDisplay) As Boolean

        Dim i As Integer

        ' description column read only
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' set each cell with the special type
        Select Case Me.PlatinumType

            ' PG_PLUS: no growing zone combo (its row field still holds 6, the weight row), and a
            ' wind speed combo at row 3 whose list length depends on the memory version.
            Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17


                dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)


                ' Description
                dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                ' Temp unit  ( c,f )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                Next

                Dim enumPressureUnit As PressureUnits
                For enumPressureUnit = 0 To 5
                    dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                Next
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                Next
                ' length  ( translation of mm,cm,m,inch,feet,yards )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                Next
                ' weight 
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                Next
                ' min vent.   (YES  NO)
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                Next
                '  Tunnel	  (YES  NO)
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                Next

                ' History resolution 
                For i = 0 To 13 - 1
                    dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                Next

                ' WindSpeedUnit

                If m_intMemoryVersion >= 9 Then
                    For i = 0 To 5 - 1
                        dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                    Next
                Else
                    For i = 0 To 4 - 1
                        dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                    Next
                End If


            Case ControllerType.PP_3, ControllerType.PP_3AC, ControllerType.PP_3ACC, ControllerType.PP_3V_FLAT

                ' From memory version 17 one loop fills six two-item lists at once; each cell
                ' still receives its items in suffix order 0 then 1, so positions match stored
                ' values. The wind speed combo is built last with five entries and no memory
                ' version test.
                If m_intMemoryVersion >= 17 Then
                    dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)

                    ' Description
                    dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                    dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                    ' Temp unit  ( c,f )
                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                        dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                        dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                        dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                        dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                        dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                    Next

                    Dim enumPressureUnit As PressureUnits
                    For enumPressureUnit = 0 To 5
                        dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                    Next
                    ' History resolution 
                    For i = 0 To 13 - 1
                        dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                    Next

                    For i = 1 To 4    ' growing zones
                        dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
                    Next

                    ' WindSpeedUnit

                    dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                    For i = 0 To 5 - 1
                        dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                    Next
                Else


                    ' Below memory version 17 the layout has no natural ventilation row; wind
                    ' speed still gets a combo at row 3 with all five entries.
                    dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                    dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)

                    dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)


                    dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)

                    ' Description
                    dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                    dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                    ' Temp unit  ( c,f )
                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                    Next

                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                    Next
                    ' length  ( translation of mm,cm,m,inch,feet,yards )
                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                    Next
                    ' weight 
                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                    Next
                    ' min vent.   (YES  NO)
                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                    Next
                    '  Tunnel	  (YES  NO)
                    For i = 0 To 1
                        dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                    Next

                    Dim enumPressureUnit As PressureUnits
                    For enumPressureUnit = 0 To 5
                        dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                    Next

                    For i = 1 To 4    ' growing zones
                        dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
                    Next

                    ' History resolution 
                    For i = 0 To 13 - 1
                        dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                    Next

                    ' WindSpeedUnit


                    For i = 0 To 5 - 1
                        dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                    Next
                End If

            ' Reached by PP_C and PP_3G as well as PP_3AC_18, PP_6 and any other type, so the wind
            ' speed row may be 0 and is handled last under a guard.
            Case Else

                dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)

                ' Description
                dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                ' Temp unit  ( c,f )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                    dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                    dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                    dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                    dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                    dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                Next

                Dim enumPressureUnit As PressureUnits
                For enumPressureUnit = 0 To 5
                    dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                Next

                ' History resolution 
                For i = 0 To 13 - 1
                    dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                Next

                For i = 1 To 4    ' growing zones
                    dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
                Next

                ' WindSpeedUnit

                If m_intWindSpeedRow <> 0 Then
                    dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                    ' Same memory version rule as the PG_PLUS branch: five wind speed entries from
                    ' version 9, four before it.
                    If m_intMemoryVersion >= 9 Then
                        For i = 0 To 5 - 1
                            dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                        Next
                    Else
                        For i = 0 To 4 - 1
                            dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                        Next
                    End If
                End If

        End Select
        Return True

    End Function

    ''' <summary>
    ''' Version 3 display setup, grouped the same way as InitializeTable's version 3 branches so
    ''' each group decorates exactly the rows assigned to it.
    ''' </summary>
    Public Function PrepareGridForDisplayVer_3(ByVal dg_display As datagridDisplay) As Boolean

        Dim i As Integer

        ' description column read only
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' set each cell with the special type
        Select Case Me.PlatinumType

            ' PG_PLUS under version 3 is decorated exactly as under version 2: no growing zone
            ' combo and a memory-dependent wind speed list at row 3.
            Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)


                ' Description
                dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                ' Temp unit  ( c,f )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                    dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                    dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                    dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                    dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                    dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                Next

                Dim enumPressureUnit As PressureUnits
                For enumPressureUnit = 0 To 5
                    dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                Next

                ' History resolution 
                For i = 0 To 13 - 1
                    dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                Next

                ' WindSpeedUnit

                If m_intMemoryVersion >= 9 Then
                    For i = 0 To 5 - 1
                        dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                    Next
                Else
                    For i = 0 To 4 - 1
                        dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                    Next
                End If
            ' PP_3 and PP_3ACC: twelve-row layout with growing zones at 7 and a five-entry wind
            ' speed list at row 3, not tied to the memory version.
            Case ControllerType.PP_3, ControllerType.PP_3ACC


                dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)

                ' Description
                dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                ' Temp unit  ( c,f )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                    dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                    dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                    dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                    dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                    dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                Next

                Dim enumPressureUnit As PressureUnits
                For enumPressureUnit = 0 To 5
                    dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                Next

                ' History resolution 
                For i = 0 To 13 - 1
                    dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                Next

                For i = 1 To 4    ' growing zones
                    dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
                Next

                ' WindSpeedUnit

                dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                For i = 0 To 5 - 1
                    dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                Next

            ' PP_3AC group: as PP_3 plus a yes/no combo on the feed area row 11; history
            ' resolution now sits at row 12.
            Case ControllerType.PP_3AC, ControllerType.PP_3AC_18, ControllerType.PP_3V_FLAT, ControllerType.PP_6

                dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFeedArea, 1, New DataGridViewComboBoxCell)

                ' Description
                dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                ' Temp unit  ( c,f )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                    dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                    dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                    dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                    dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                    dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                    ' Feed area uses the same yes/no keys, so a stored FeedArea of 1 shows the
                    ' text of "PP_Yes_No1", the second item.
                    dg_display.set_ComboCellList(m_intFeedArea, 1, Language("PP_Yes_No" & i))

                Next

                Dim enumPressureUnit As PressureUnits
                For enumPressureUnit = 0 To 5
                    dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                Next

                ' History resolution 
                For i = 0 To 13 - 1
                    dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                Next

                For i = 1 To 4    ' growing zones
                    dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
                Next

                ' WindSpeedUnit

                dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                For i = 0 To 5 - 1
                    dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                Next

            ' Reached by PP_C, PP_3G and any type not named above; wind speed is again added only
            ' when its row is not 0.
            Case Else

                dg_display.set_CellPresentation(m_intTemperatureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intStaticPressureUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intFanAirCapacityUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intLengthUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intWeightUnitRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intMinimumVentRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intTunnelRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intHistoryResolutionRow, 1, New DataGridViewComboBoxCell)
                dg_display.set_CellPresentation(m_intGrowingZonesRow, 1, New DataGridViewComboBoxCell)

                ' Description
                dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Color.LightGray  ' ReadOnlyColor

                ' Temp unit  ( c,f )
                For i = 0 To 1
                    dg_display.set_ComboCellList(m_intTemperatureUnitRow, 1, Language("PP_Temp_Unit" & i))
                    dg_display.set_ComboCellList(m_intFanAirCapacityUnitRow, 1, Language("PP_Capacity_Unit" & i))
                    dg_display.set_ComboCellList(m_intLengthUnitRow, 1, Language("PP_Length_Unit" & i))
                    dg_display.set_ComboCellList(m_intWeightUnitRow, 1, Language("PP_Weight_Unit" & i))
                    dg_display.set_ComboCellList(m_intMinimumVentRow, 1, Language("PP_Yes_No" & i))
                    dg_display.set_ComboCellList(m_intTunnelRow, 1, Language("PP_Yes_No" & i))
                Next

                Dim enumPressureUnit As PressureUnits
                For enumPressureUnit = 0 To 5
                    dg_display.set_ComboCellList(m_intStaticPressureUnitRow, 1, Language("PP_Pressure_Unit" & enumPressureUnit))
                Next

                ' History resolution 
                For i = 0 To 13 - 1
                    dg_display.set_ComboCellList(m_intHistoryResolutionRow, 1, Language("PP_Install_Setup_His_Res" & i))
                Next
                For i = 1 To 4    ' growing zones
                    dg_display.set_ComboCellList(m_intGrowingZonesRow, 1, i.ToString)
                Next

                ' WindSpeedUnit

                If m_intWindSpeedRow <> 0 Then
                    dg_display.set_CellPresentation(m_intWindSpeedRow, 1, New DataGridViewComboBoxCell)
                    If m_intMemoryVersion >= 9 Then
                        For i = 0 To 5 - 1
                            dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                        Next
                    Else
                        For i = 0 To 4 - 1
                            dg_display.set_ComboCellList(m_intWindSpeedRow, 1, Language("PP_WindSpeedUnit" & i))
                        Next
                    End If
                End If

        End Select


        Return True

    End Function

    ''' <summary>
    ''' Sets the grid size before it is filled: two columns (labels and values) and a row count per
    ''' version and controller type; rows beyond the label list receive no label.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2 ' 2 columns
        Select Case Me.Table_Version
            Case 1
                ' Version 1 has eleven rows, 0 to 10, one per key in m_strListParamLanguage.
                m_intTableTotalRows = 11
            Case 2
                Select Case Me.PlatinumType
                    Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                        m_intTableTotalRows = 11
                    ' PP_C, PP_3G and the PP_3 family get twelve rows from memory version 17 and
                    ' eleven below it; PG_PLUS always has eleven and every other type twelve.
                    Case ControllerType.PP_C, ControllerType.PP_3, ControllerType.PP_3AC, _
                     ControllerType.PP_3G, ControllerType.PP_3ACC, ControllerType.PP_3V_FLAT
                        If m_intMemoryVersion >= 17 Then
                            m_intTableTotalRows = 12
                        Else
                            m_intTableTotalRows = 11
                        End If
                    Case Else
                        m_intTableTotalRows = 12
                End Select
            Case 3
                Select Case Me.PlatinumType
                    Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                        m_intTableTotalRows = 11

                    ' For version 3 both memory version branches give the same result: PP_3G and
                    ' PP_C get eleven rows and PP_3 and PP_3ACC get twelve. For example PP_3ACC at
                    ' memory version 20 takes the inner Else and gets twelve.
                    Case ControllerType.PP_C, ControllerType.PP_3, _
                    ControllerType.PP_3G, ControllerType.PP_3ACC

                        If m_intMemoryVersion >= 17 Then
                            If (Me.PlatinumType = ControllerType.PP_3G Or
                                Me.PlatinumType = ControllerType.PP_C) Then
                                m_intTableTotalRows = 11
                            Else
                                m_intTableTotalRows = 12
                            End If
                        Else
                            m_intTableTotalRows = If(Me.PlatinumType = ControllerType.PP_3G OrElse Me.PlatinumType = ControllerType.PP_C, 11, 12)
                        End If

                    ' Thirteen rows, ending with feed area at 11 and history at 12, the length of
                    ' m_strListParamLanguage_BRE_PP6_16.
                    Case ControllerType.PP_3AC, ControllerType.PP_3AC_18, ControllerType.PP_3V_FLAT, ControllerType.PP_6

                        m_intTableTotalRows = 13
                    Case Else
                        m_intTableTotalRows = 12
                End Select
            ' Other versions leave m_intTableTotalRows at whatever value it already had.
            Case Else
        End Select


    End Sub

    ''' <summary>
    ''' Fills the data table from m_objProgramSetup using the per-version routine; unknown versions
    ''' add nothing.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case Table_Version

            Case 1

                Call ConvertDataFromStructureToDataTableVer_1(dg_table)
            Case 2
                Call ConvertDataFromStructureToDataTableVer_2(dg_table)
            Case 3
                Call ConvertDataFromStructureToDataTableVer_3(dg_table)


        End Select
    End Sub

    ''' <summary>
    ''' Writes one translated label per row into column 0, then each value into column 1 of its row
    ''' field, translating stored numbers by appending them to a key prefix; natural ventilation and
    ''' wind speed are not shown in version 1.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer_1(ByRef dg_table As datagridTable)

        Dim i As Integer


        For i = 0 To m_strListParamLanguage.Count - 1
            ' Key i of the list goes to row i, column 0, so the label order is the row order.
            dg_table.AddData(Language.Item(m_strListParamLanguage.Item(i)), i, 0)
        Next


        ' The key is the prefix plus the stored number, for example VentMode 2 gives
        ' "PP_Vent_Mode2", translated and placed in row 0.
        dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)

        dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
        dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
        dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
        dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
        dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
        ' Growing zone is written as its plain number text, e.g. 3 becomes "3", matching the
        ' untranslated "1" to "4" combo items.
        dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
        dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
        dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

        dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

        ' The base help array and the change tracker are updated only after every cell has been
        ' written, so both see the complete table.
        Call MyBase.UpdateHelpArray(dg_table)
        Call UpdateChangesMonitorTracker(dg_table)

    End Sub

    ''' <summary>
    ''' Version 2 fill: each branch pairs a label list with the value rows InitializeTable assigned
    ''' to the same controller group, so branch membership here must stay in step with
    ''' InitializeTable and PrepareGridForDisplayVer_2.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer_2(ByRef dg_table As datagridTable)
        Dim i As Integer

        Select Case MyBase.PlatinumType
            ' PG_PLUS: Pig labels, wind speed value at row 3, no growing zone value; rows 0 to 10
            ' otherwise follow the PG_PLUS layout.
            Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                For i = 0 To m_strListParamLanguage_Pig.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_Pig.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

            Case ControllerType.PP_3, ControllerType.PP_3AC, ControllerType.PP_3ACC, _
                ControllerType.PP_3V_FLAT

                ' From memory version 17 the twelve ALL labels are used and natural ventilation is
                ' written at row 9; below 17 (the Else) the eleven STD labels are used and no
                ' natural ventilation value is written.
                If m_intMemoryVersion >= 17 Then
                    For i = 0 To m_strListParamLanguage_ALL.Count - 1
                        dg_table.AddData(Language.Item(m_strListParamLanguage_ALL.Item(i)), i, 0)
                    Next

                    dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                    dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                    dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                    dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                    dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                    dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                    dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                    dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                    dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                    dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.NaturalVentilation), m_intNaturalVentilationRow, 1)
                    dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                    dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

                Else
                    For i = 0 To m_strListParamLanguage_STD.Count - 1
                        dg_table.AddData(Language.Item(m_strListParamLanguage_STD.Item(i)), i, 0)
                    Next

                    dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                    dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                    dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                    dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                    dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                    dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                    dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                    dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                    dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                    dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                    dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)
                End If

            ' PP_C and PP_3G: 3G labels and no wind speed value, since their wind speed row is 0
            ' and writing it would overwrite the ventilation mode at row 0.
            Case ControllerType.PP_C, ControllerType.PP_3G

                For i = 0 To m_strListParamLanguage_3G.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_3G.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)


            ' Remaining types use the twelve ALL labels with wind speed at row 3; no natural
            ' ventilation value is written in this branch.
            Case Else

                For i = 0 To m_strListParamLanguage_ALL.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_ALL.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

        End Select

        ' Runs once after whichever branch filled the table.
        Call MyBase.UpdateHelpArray(dg_table)
        Call UpdateChangesMonitorTracker(dg_table)

    End Sub
    ''' <summary>
    ''' Version 3 fill, grouped the same way as InitializeTable's version 3 branches.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer_3(ByRef dg_table As datagridTable)
        Dim i As Integer

        Select Case MyBase.PlatinumType
            ' PG_PLUS values are written exactly as under version 2, with Pig labels.
            Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                For i = 0 To m_strListParamLanguage_Pig.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_Pig.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

            ' PP_3 and PP_3ACC: ALL labels, including the natural ventilation value at row 9.
            Case ControllerType.PP_3, ControllerType.PP_3ACC

                For i = 0 To m_strListParamLanguage_ALL.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_ALL.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.NaturalVentilation), m_intNaturalVentilationRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

            ' PP_3AC group: thirteen labels and the same values as PP_3 plus the feed area as
            ' yes/no text at row 11; history goes to row 12 after it.
            Case ControllerType.PP_3AC, ControllerType.PP_3AC_18, ControllerType.PP_3V_FLAT, ControllerType.PP_6
                For i = 0 To m_strListParamLanguage_BRE_PP6_16.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_BRE_PP6_16.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.NaturalVentilation), m_intNaturalVentilationRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.FeedArea), m_intFeedArea, 1)
                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

            ' PP_C and PP_3G: no wind speed value, same as version 2.
            Case ControllerType.PP_C, ControllerType.PP_3G
                For i = 0 To m_strListParamLanguage_3G.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_3G.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

            ' Any other type: ALL labels, wind speed at row 3, no natural ventilation value.
            Case Else

                For i = 0 To m_strListParamLanguage_ALL.Count - 1
                    dg_table.AddData(Language.Item(m_strListParamLanguage_ALL.Item(i)), i, 0)
                Next

                dg_table.AddData(Language("PP_Vent_Mode" & m_objProgramSetup.VentMode), m_intVentilationModeRow, 1)
                dg_table.AddData(Language("PP_Temp_Unit" & m_objProgramSetup.TemperatureUnit), m_intTemperatureUnitRow, 1)
                dg_table.AddData(Language("PP_Pressure_Unit" & m_objProgramSetup.PressureUnit), m_intStaticPressureUnitRow, 1)
                dg_table.AddData(Language("PP_WindSpeedUnit" & m_objProgramSetup.SpeedUnit), m_intWindSpeedRow, 1)
                dg_table.AddData(Language("PP_Capacity_Unit" & m_objProgramSetup.CapacityUnit), m_intFanAirCapacityUnitRow, 1)
                dg_table.AddData(Language("PP_Length_Unit" & m_objProgramSetup.LengthUnit), m_intLengthUnitRow, 1)
                dg_table.AddData(Language("PP_Weight_Unit" & m_objProgramSetup.WeightUnit), m_intWeightUnitRow, 1)
                dg_table.AddData(m_objProgramSetup.GrowingZone.ToString, m_intGrowingZonesRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.MinimumVentilation), m_intMinimumVentRow, 1)
                dg_table.AddData(Language("PP_Yes_No" & m_objProgramSetup.TunnelVentilation), m_intTunnelRow, 1)

                dg_table.AddData(Language("PP_Install_Setup_His_Res" & m_objProgramSetup.HistoryResolution), m_intHistoryResolutionRow, 1)

        End Select

        Call MyBase.UpdateHelpArray(dg_table)
        Call UpdateChangesMonitorTracker(dg_table)

    End Sub

    ''' <summary>
    ''' Copies grid selections back into m_objProgramSetup for the table version. AbortTransmit is
    ''' not passed to the version routines and none of them assigns it, so this table leaves the
    ''' caller's flag unchanged.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


        Select Case Me.Table_Version

            Case 1

                Call UpdateStructVer_1(dg_table, dg_display)
            Case 2
                Call UpdateStructVer_2(dg_table, dg_display)
            Case 3
                Call UpdateStructVer_3(dg_table, dg_display)


        End Select

    End Sub
    ''' <summary>
    ''' Every field except growing zone is read with dg_display.Item and narrowed with CByte. CByte
    ''' throws if a value cannot be converted or lies outside 0 to 255, and because assignments run
    ''' in order, a failure part-way leaves the earlier fields already changed.
    ''' </summary>
    Public Sub UpdateStructVer_1(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


        With m_objProgramSetup
            .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
            .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
            ' Growing zone alone is read from dg_table, whose cell holds the digit text "1" to
            ' "4"; CByte turns that text into the zone number, so "3" stores 3.
            .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
            .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
            ' Version 1 also reads natural ventilation from its default row 8.
            .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
            .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
            .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

            .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
            .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
            .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
        End With

    End Sub

    ''' <summary>
    ''' Version 2 update; each branch reads only the rows of its controller group's layout, so the
    ''' set of fields written varies by type.
    ''' </summary>
    Public Sub UpdateStructVer_2(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Me.PlatinumType

            ' PG_PLUS: GrowingZone is not assigned and keeps its previous value; SpeedUnit is read
            ' from row 3.
            Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                With m_objProgramSetup

                    .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                    .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                    .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                    .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                    .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                    .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                    .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                    .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                    .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                    .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                End With

            Case ControllerType.PP_3, ControllerType.PP_3AC, ControllerType.PP_3ACC, _
                    ControllerType.PP_3V_FLAT

                ' From memory version 17 natural ventilation is read from row 9; below 17 (the
                ' Else) it is not assigned at all, because that layout has no such row.
                If m_intMemoryVersion >= 17 Then
                    With m_objProgramSetup

                        .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                        .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                        .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
                        .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                        .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                        .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                        .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                        .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                        .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                        .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                        .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                    End With
                Else

                    With m_objProgramSetup

                        .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                        .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                        .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
                        .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                        .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                        .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                        .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                        .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                        .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                        .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                    End With
                End If
            ' Reached by PP_C and PP_3G as well as every other type, so the wind speed row may be
            ' 0.
            Case Else

                With m_objProgramSetup

                    .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                    .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                    .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
                    .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                    .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                    .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                    .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                    .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                    .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                    .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                    ' For PP_C and PP_3G the row is 0, so SpeedUnit keeps its previous value
                    ' instead of taking the ventilation mode cell; for other types row 3 is read.
                    If m_intWindSpeedRow <> 0 Then .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                End With


        End Select

    End Sub
    ''' <summary>
    ''' Version 3 update, grouped like InitializeTable's version 3 branches.
    ''' </summary>
    Public Sub UpdateStructVer_3(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Me.PlatinumType

            ' PG_PLUS: same fields as in version 2, with no GrowingZone.
            Case ControllerType.PG_PLUS_5, ControllerType.PG_PLUS_17

                With m_objProgramSetup

                    .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                    .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                    .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                    .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                    .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                    .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                    .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                    .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                    .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                    .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                End With

            ' PP_3 and PP_3ACC read natural ventilation from row 9 and wind speed from row 3 with
            ' no guard, since both rows exist in their layout.
            Case ControllerType.PP_3, ControllerType.PP_3ACC

                With m_objProgramSetup

                    .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                    .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                    .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
                    .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                    .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                    .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                    .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                    .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                    .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                    .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                    .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                End With
            ' PP_3AC group: the PP_3 fields plus FeedArea from row 11; this is the only branch
            ' that assigns FeedArea, which CopyDataForTransmitVer_3 then sends as the twelfth
            ' byte.
            Case ControllerType.PP_3AC, ControllerType.PP_3AC_18, ControllerType.PP_3V_FLAT, ControllerType.PP_6

                With m_objProgramSetup

                    .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                    .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                    .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
                    .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                    .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                    .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                    .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                    .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                    .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                    .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                    .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                    .FeedArea = CByte(dg_display.Item(m_intFeedArea, 1))
                End With

            ' Any other type, PP_C and PP_3G included; wind speed is again guarded against row 0.
            Case Else

                With m_objProgramSetup

                    .TemperatureUnit = CByte(dg_display.Item(m_intTemperatureUnitRow, 1))
                    .PressureUnit = CByte(dg_display.Item(m_intStaticPressureUnitRow, 1))
                    .GrowingZone = CByte(dg_table(m_intGrowingZonesRow, 1))
                    .MinimumVentilation = CByte(dg_display.Item(m_intMinimumVentRow, 1))
                    .NaturalVentilation = CByte(dg_display.Item(m_intNaturalVentilationRow, 1))
                    .TunnelVentilation = CByte(dg_display.Item(m_intTunnelRow, 1))
                    .HistoryResolution = CByte(dg_display.Item(m_intHistoryResolutionRow, 1))

                    .LengthUnit = CByte(dg_display.Item(m_intLengthUnitRow, 1))
                    .CapacityUnit = CByte(dg_display.Item(m_intFanAirCapacityUnitRow, 1))
                    .WeightUnit = CByte(dg_display.Item(m_intWeightUnitRow, 1))
                    If m_intWindSpeedRow <> 0 Then .SpeedUnit = CByte(dg_display.Item(m_intWindSpeedRow, 1))
                End With


        End Select

    End Sub
    ''' <summary>
    ''' Only the row number is passed on to CheckChange, narrowed to Short; the column number and
    ''' the table contents beyond what CheckChange reads play no part here.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        CheckChange(CType(row_num, Short), dg_table)
    End Sub

    ''' <summary>
    ''' Adds m_objProgramSetup to the caller's list; it is the only object this table contributes,
    ''' the same one its update and transmit routines work on.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

        VariablesList.Add(m_objProgramSetup)

    End Sub

End Class
