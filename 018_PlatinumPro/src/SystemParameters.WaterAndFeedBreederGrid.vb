' Fills the breeder water-and-feed section of a settings grid from
' m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder. Each group is an uppercased header row, whose
' position is recorded in header_rows_list, followed by setting rows that carry a localized label,
' a display value, a key string and a row number. The counters are passed ByRef, so the caller's
' row and list positions carry on past this section for whatever it writes next.
' m_intMemoryVersion chooses between two label sets for the cycle settings, and
' m_objProgramSetup.AdvanceFeed can leave out the auger group.
Imports DalnoMex


Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    'Values objects

#Region " Breeder Curve Data "

    ''' <summary>
    ''' Appends rows to dg_table and advances row_num, header_row_index and Decimal_row_index
    ''' through the ByRef parameters. Versions 0 to 21 add 18 rows with 5 headers. Other versions
    ''' add the same 18 rows and 5 headers, or 15 rows and 4 headers when AdvanceFeed is True. A
    ''' caller that sizes or later walks the grid has to allow for either count.
    ''' </summary>
    Protected Sub UpdateWaterAndFeedBreederSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer,
                                         ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table
            .AddRow()
            ' Each header gets its own AddRow before its position is recorded. The current row_num
            ' is inserted at list slot header_row_index, and that index is then passed to increase
            ' so the next header goes into the following slot.
            header_rows_list.Insert(increase(header_row_index), row_num)

            'Header curve
            .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderTaget").ToString.ToUpper
            .AddRow()
            'Target Duration
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.TargetFrom")
            ' Time settings go through FromNumToTime, so column 1 holds the display form rather
            ' than the stored number. Column 2 holds the same key string that the label lookup
            ' uses.
            .Item(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.TargetFrom)
            .Item(row_num, 2) = "WaterAndFeedBreeder.TargetFrom"
            ' Column 3 takes the result of increase(row_num), and the same call moves row_num on.
            ' The row added by the next AddRow is therefore addressed by the new count rather than
            ' overwriting this one.
            .Item(row_num, 3) = increase(row_num)
            'Target Duration
            .AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.TargetTo")
            .Item(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.TargetTo)
            .Item(row_num, 2) = "WaterAndFeedBreeder.TargetTo"
            .Item(row_num, 3) = increase(row_num)
            .AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.TargetOffset")
            ' TargetOffset is a difference, so it is formatted with DiffToView instead of
            ' FromNumToTime.
            .Item(row_num, 1) = DiffToView(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.TargetOffset)
            .Item(row_num, 2) = "WaterAndFeedBreeder.TargetOffset"
            ' TargetOffset is the only row recorded in Decimal_rows in this section. Its position
            ' is inserted before row_num is advanced on the next line, so the list holds this
            ' row's own index.
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)

            'Header curve
            .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderFeedLine").ToString.ToUpper
            'Feed Line down 1
            .AddRow()
            ' The four feed-line settings are all time values shown through FromNumToTime, in the
            ' same column layout as the target rows.
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineDown1")
            .Item(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.LineDown1)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineDown1"
            .Item(row_num, 3) = increase(row_num)
            .AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineUp1")
            .Item(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.LineUp1)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineUp1"
            .Item(row_num, 3) = increase(row_num)
            .AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineDown2")
            .Item(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.LineDown2)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineDown2"
            .Item(row_num, 3) = increase(row_num)
            .AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineUp2")
            .Item(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.LineUp2)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineUp2"
            .Item(row_num, 3) = increase(row_num)


            .AddRow()


            header_rows_list.Insert(increase(header_row_index), row_num)

            'Header curve
            .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderWaterCycle").ToString.ToUpper
            ' Memory versions 0 through 21 use labels without the ".Sec" suffix and always include
            ' the auger group. Negative versions and versions above 21 take the Else branch.
            If m_intMemoryVersion >= 0 AndAlso m_intMemoryVersion <= 21 Then
                'Water cycle on 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOn")
                ' Cycle on and off values go into column 1 as stored, with no time or difference
                ' formatting, in both branches.
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.WaterCycleOn
                .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOn"
                .Item(row_num, 3) = increase(row_num)
                'Water cycle off 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOff")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.WaterCycleOff
                .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOff"
                .Item(row_num, 3) = increase(row_num)

                .AddRow()

                header_rows_list.Insert(increase(header_row_index), row_num)


                'Header curve
                .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderFeederCycle").ToString.ToUpper
                'Feeder cycle on 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOn")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.FeederCycleOn
                .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOn"
                .Item(row_num, 3) = increase(row_num)
                'Feeder cycle off 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOff")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.FeederCycleOff
                .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOff"
                .Item(row_num, 3) = increase(row_num)

                .AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                'Header curve
                .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderAugerCycle").ToString.ToUpper

                'Augar cycle on 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOn")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.AugerCycleOn
                .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOn"
                .Item(row_num, 3) = increase(row_num)
                'Augar cycle off 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOff")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.AugerCycleOff
                .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOff"
                .Item(row_num, 3) = increase(row_num)

            Else

                'Water cycle on 
                .AddRow()
                ' Compared with the branch above, only column 0 changes, to the ".Sec" label keys.
                ' The column 2 keys stay the same, so anything reading column 2 sees identical
                ' keys whichever version is loaded.
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOn.Sec")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.WaterCycleOn
                .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOn"
                .Item(row_num, 3) = increase(row_num)
                'Water cycle off 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOff.Sec")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.WaterCycleOff
                .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOff"
                .Item(row_num, 3) = increase(row_num)

                .AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)

                'Header curve
                .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderFeederCycle").ToString.ToUpper
                'Feeder cycle on 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOn.Sec")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.FeederCycleOn
                .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOn"
                .Item(row_num, 3) = increase(row_num)
                'Feeder cycle off 
                .AddRow()
                .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOff.Sec")
                .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.FeederCycleOff
                .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOff"
                .Item(row_num, 3) = increase(row_num)

                ' When AdvanceFeed is True, the auger header and both auger rows are skipped.
                ' row_num then ends three rows short of the False case, and header_row_index ends
                ' one short.
                If m_objProgramSetup.AdvanceFeed = False Then
                    .AddRow()
                    header_rows_list.Insert(increase(header_row_index), row_num)
                    'Header curve
                    .Item(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderAugerCycle").ToString.ToUpper

                    'Augar cycle on 
                    .AddRow()
                    ' The auger rows follow the same layout as the water and feeder rows: a ".Sec"
                    ' label, the raw stored value, the unchanged key, and the row number taken
                    ' from increase.
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOn.Sec")
                    .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.AugerCycleOn
                    .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOn"
                    .Item(row_num, 3) = increase(row_num)
                    'Augar cycle off 
                    .AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOff.Sec")
                    .Item(row_num, 1) = m_objSys_WaterAndFeed_Bre.WaterAndFeedBreeder.AugerCycleOff
                    .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOff"
                    .Item(row_num, 3) = increase(row_num)
                End If


            End If
        End With

    End Sub

#End Region
End Class
