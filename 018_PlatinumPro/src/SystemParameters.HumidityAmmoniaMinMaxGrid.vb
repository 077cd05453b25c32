' Builds the humidity, CO2, ammonia and soft min/max level sections of a system-parameter grid.
' Each section is a header row followed by setting rows. A setting row holds a translated label in
' column 0, the display value in column 1, the setting's key string in column 2 and its own row
' index in column 3. The callers pass in shared ByRef counters, so each sub starts writing where
' the previous one stopped and records header, decimal and combo rows into the class-wide lists.
' Which rows appear depends on each table's Table_Version and on m_enumPlatinumType.
Imports DalnoMex
Imports SolnoLio

Partial Public Class SystemParameters
    Inherits cPlatinumProTable



    ''' <summary>
    ''' Adds the humidity section and then the CO2 section. The version and controller-type checks
    ''' below decide which optional rows exist, so the row count can differ between controllers.
    ''' </summary>
    Protected Overridable Sub UpdateHumidityAndCO2SetInGrid(ByRef dg_table As datagridTable,
                                                            ByRef row_num As Integer,
                                                            ByRef combo_row_index As Integer,
                                                            ByRef header_row_index As Integer,
                                                            ByRef Decimal_row_index As Integer)



        With dg_table
            .AddRow()
            ' The header's index is inserted before row_num moves on, so the list holds the header
            ' row itself and not the row after it.
            header_rows_list.Insert(increase(header_row_index), row_num)

            .Value(row_num, 0) = Language("Sys_Param_Humidity_Header").ToString.ToUpper

            ' row_num goes through increase only on a row's last write. Every earlier cell of the
            ' row shares one index, so moving the increase earlier would split the row.
            .Value(increase(row_num), 1) = ""
            .AddRow()

            .Value(row_num, 0) = Language("Sys_Humidity_struct.Humidity_Hyst")
            .Value(row_num, 1) = m_objSys_Humidity.HumidityHyst
            .Value(row_num, 2) = "Sys_Humidity_struct.Humidity_Hyst"
            .Value(row_num, 3) = increase(row_num)

            .AddRow() ' does diff calculation starts by heating ?
            .Value(row_num, 0) = Language("Sys_Humidity_struct.Humidity_Below_heat")
            ' The display text is looked up by appending the stored flag to the key. For example,
            ' a value of 1 looks up "PP_Yes_No1".
            .Value(row_num, 1) = Language("PP_Yes_No" & m_objSys_Humidity.HumidityBelowheat)
            .Value(row_num, 2) = "Sys_Humidity_struct.Humidity_Below_heat"

            .Value(row_num, 3) = row_num
            ' Yes/No rows pass 1 to define_grid_cell_combo. The device rows pass
            ' StrComboList.Count - 1 in the same position.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

            ' The treatment-device row exists only from table version 2 on. Its cell shows the
            ' stored strSelectedDevice text directly instead of a translated value.
            If m_objSys_Humidity.Table_Version >= CType(2, TableVersion) Then
                .AddRow()
                .Value(row_num, 0) = Language("Sys_Humidity_Treatment")
                .Value(row_num, 1) = m_objSys_Humidity.strSelectedDevice
                .Value(row_num, 2) = "Sys_Humidity_Treatment"
                .Value(row_num, 3) = row_num
                define_grid_cell_combo(increase(row_num), m_objSys_Humidity.StrComboList.count - 1, "Humidity_StrComboList", combo_rows)

            End If

            If m_objSys_Humidity.Table_Version >= CType(3, TableVersion) Then
                Select Case m_enumPlatinumType
                    ' The humidity heater subsection is added only for controller types 1101 to
                    ' 1104 and 1116. Every other type skips it.
                    Case CType(1101, ControllerType) To CType(1104, ControllerType), CType(1116, ControllerType)

                        .AddRow()

                        header_rows_list.Insert(increase(header_row_index), row_num)

                        .Value(row_num, 0) = Language("Sys_Param_Humidity_Heater_Header").ToString.ToUpper
                        .Value(increase(row_num), 1) = ""

                        .AddRow()
                        .Value(row_num, 0) = Language("Sys_Humidity_New.Treatment_By_Heaters")
                        .Value(row_num, 1) = Language("PP_Yes_No" & m_objSys_Humidity.Humiditybyheater)
                        .Value(row_num, 2) = "Sys_Humidity_New.Treatment_By_Heaters"

                        .Value(row_num, 3) = row_num
                        define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

                        .AddRow()
                        .Value(row_num, 0) = Language("Sys_Humidity_New.Treatment_Out_Temp")
                        .Value(row_num, 1) = Me.DiffToView(CSng(m_objSys_Humidity.Humidityoutsidetempbyheater))
                        .Value(row_num, 2) = "Sys_Humidity_New.Treatment_Out_Temp"
                        ' The row is added to Decimal_rows before column 3 advances row_num, so
                        ' the recorded index is this row's.
                        Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                        .Value(row_num, 3) = increase(row_num)

                        .AddRow()
                        .Value(row_num, 0) = Language("Sys_Humidity_New.Diff_to_Stop_Treat_By_Heaters")
                        .Value(row_num, 1) = Me.DiffToView(CSng(m_objSys_Humidity.Humiditydiffforheat))
                        .Value(row_num, 2) = "Sys_Humidity_New.Diff_to_Stop_Treat_By_Heaters"

                        Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                        .Value(row_num, 3) = increase(row_num)


                End Select
            End If


            ' The CO2 section always follows the humidity section, whatever the humidity version
            ' or controller type.
            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)

            .Value(row_num, 0) = Language("Sys_Param_CO2_Header").ToString.ToUpper
            .Value(increase(row_num), 1) = ""


            .AddRow() ' pre-heat for approve ventialtion

            .Value(row_num, 0) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
            .Value(row_num, 1) = Language("PP_Yes_No" & m_objSys_CO2.CO2Belowheat)
            .Value(row_num, 2) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
            .Value(row_num, 3) = row_num

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

            If m_objSys_CO2.Table_Version >= CType(2, TableVersion) Then

                .AddRow()
                .Value(row_num, 0) = Language("Sys_CO2_Treatment")
                .Value(row_num, 1) = m_objSys_CO2.strSelectedDevice
                .Value(row_num, 2) = "Sys_CO2_Treatment"
                .Value(row_num, 3) = row_num
                define_grid_cell_combo(increase(row_num), m_objSys_CO2.StrComboList.count - 1, "CO2_StrComboList", combo_rows)

            End If

            ' The CO2 heater subsection needs table version 3. Unlike the humidity case, it is
            ' inverted: the listed types get nothing and all others get the rows.
            If m_objSys_CO2.Table_Version >= CType(3, TableVersion) Then

                Select Case m_enumPlatinumType
                    Case CType(1106, ControllerType), CType(1107, ControllerType), CType(1115, ControllerType), CType(1117, ControllerType)

                    ' Types 1106, 1107, 1115 and 1117 fall into the empty Case above, so no CO2
                    ' heater rows are written for them.
                    Case Else

                        .AddRow()

                        header_rows_list.Insert(increase(header_row_index), row_num)

                        .Value(row_num, 0) = Language("Sys_Param_CO2_Heater_Header").ToString.ToUpper
                        .Value(increase(row_num), 1) = ""


                        .AddRow()
                        .Value(row_num, 0) = Language("Sys_CO2_New.CO2ByHeater")
                        .Value(row_num, 1) = Language("PP_Yes_No" & m_objSys_CO2.CO2ByHeater)
                        .Value(row_num, 2) = "Sys_CO2_New.CO2ByHeater"
                        .Value(row_num, 3) = row_num

                        define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

                        .AddRow()
                        .Value(row_num, 0) = Language("Sys_CO2_New.OutTempByHeat")
                        ' Stored heater values go through CSng and then DiffToView before display.
                        ' Their rows are tracked in Decimal_rows like the humidity heater rows.
                        .Value(row_num, 1) = Me.DiffToView(CSng(m_objSys_CO2.OutTempByHeat))
                        .Value(row_num, 2) = "Sys_CO2_New.OutTempByHeat"
                        Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                        .Value(row_num, 3) = increase(row_num)

                        .AddRow()
                        .Value(row_num, 0) = Language("Sys_CO2_New.DiffForHeat")
                        .Value(row_num, 1) = Me.DiffToView(CSng(m_objSys_CO2.DiffForHeat))
                        .Value(row_num, 2) = "Sys_CO2_New.DiffForHeat"


                        Decimal_rows.Insert(increase(Decimal_row_index), row_num)

                        .Value(row_num, 3) = increase(row_num)


                End Select


            End If

        End With

    End Sub

    ''' <summary>
    ''' Adds a fixed ammonia section with no version or controller checks: one header, a Yes/No row
    ''' and a device row.
    ''' </summary>
    Protected Overridable Sub UpdateAmmoniaSetInGrid(ByRef dg_table As datagridTable,
                                                     ByRef row_num As Integer,
                                                     ByRef combo_row_index As Integer,
                                                     ByRef header_row_index As Integer,
                                                     ByRef Decimal_row_index As Integer)


        With dg_table
            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)

            .Value(row_num, 0) = Language("Sys_Param_Ammonia_Header").ToString.ToUpper
            .Value(increase(row_num), 1) = ""

            .AddRow() ' pre-heat for approve ventialtion

            .Value(row_num, 0) = Language("Sys_AmmoniaLevel_Struct.AmmoniaTreatmentBelowHeat")
            ' The values come from m_objSys_Ammonia_Pre, while the row keys in column 2 use the
            ' AmmoniaLevel and Ammonia_Treatment names.
            .Value(row_num, 1) = Language("PP_Yes_No" & m_objSys_Ammonia_Pre.AmmoniaBelowheat)
            .Value(row_num, 2) = "Sys_AmmoniaLevel_Struct.AmmoniaTreatmentBelowHeat"
            .Value(row_num, 3) = row_num

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

            .AddRow()
            .Value(row_num, 0) = Language("Sys_Ammonia_Treatment")
            .Value(row_num, 1) = m_objSys_Ammonia_Pre.strSelectedDevice
            .Value(row_num, 2) = "Sys_Ammonia_Treatment"
            .Value(row_num, 3) = row_num
            ' The combo bound is taken from the list's current Count. An empty StrComboList would
            ' pass -1 here.
            define_grid_cell_combo(increase(row_num), m_objSys_Ammonia_Pre.StrComboList.Count - 1, "Ammonia_StrComboList", combo_rows)

        End With

    End Sub

    ''' <summary>
    ''' Adds the soft-level section: one decimal row for Soft_Diff and one combo row for the
    ''' temperature source.
    ''' </summary>
    Protected Overridable Sub UpdateMinMaxLevelSetInGrid(ByRef dg_table As datagridTable,
                                                         ByRef row_num As Integer,
                                                         ByRef combo_row_index As Integer,
                                                         ByRef header_row_index As Integer,
                                                         ByRef Decimal_row_index As Integer)


        With dg_table

            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)

            .Value(row_num, 0) = Language("Sys_Param_Soft_Level_Header").ToString.ToUpper
            .Value(increase(row_num), 1) = ""

            .AddRow()

            .Value(row_num, 0) = Language("Sys_MinMaxLevel_Struct.Soft_Diff")
            .Value(row_num, 1) = DiffToView(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff)
            .Value(row_num, 2) = "Sys_MinMaxLevel_Struct.Soft_Diff"
            ' The Soft_Diff row is recorded as decimal before the increase in column 3 moves
            ' row_num to the next row.
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)

            .Value(row_num, 3) = increase(row_num)

            .AddRow()
            .Value(row_num, 0) = Language("Sys_MinMaxLevel_Struct.Temp_Choice")

            ' Temp_Choice is used directly as an index into m_listStrInOutAtticText, so the stored
            ' value must fall within that list's bounds.
            .Value(row_num, 1) = m_listStrInOutAtticText(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice)
            .Value(row_num, 2) = "Sys_MinMaxLevel_Struct.Temp_Choice"
            .Value(row_num, 3) = row_num
            ' The row is bound to the "PP_Out_In" combo with 2 as its bound. The Yes/No rows use 1
            ' in that position.
            define_grid_cell_combo(increase(row_num), 2, "PP_Out_In", combo_rows)

        End With

    End Sub


End Class
