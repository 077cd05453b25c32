' Lays out the water-and-feed table as 50 rows with Day and Time columns, followed by one column
' for each water, feed and auger relay present in the relay layout, and packs edited rows back
' into the structure array. For each relay column, SetRowsAndColsNum fills three parallel lists
' (header, value mask and relay type) in column order. UpdateStruct walks the same columns and
' reads those lists by position, so it depends on SetRowsAndColsNum having run first. Each row's
' Water, Feed and Auger values are the sums of the masks of that group's checked columns.
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

Public Class WaterAndFeed
    Inherits Controller_405_Tables.WaterAndFeed

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 50
        m_intTableTotalColumns = 2 '' Day ,Time

        Dim i As Relays

        ' The relay being sought is placed in Utilities.SearchedValue before Array.Exists runs,
        ' because its predicate receives only each layout item. A relay missing from _RelaysLayout
        ' gets no column.
        For i = Relays.WATER1 To Relays.WATER4
            '' (PREV_PREV_replaced frm&array size ) 'using relays layout 
            Utilities.SearchedValue = i
            If Not Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                Continue For
            End If
            m_intTableTotalColumns += 1
            m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
            ' The mask is picked by the relay's offset from its group's first relay, not by how many
            ' columns were added, so a relay keeps the same mask even when earlier relays of its group
            ' are absent.
            m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.WATER1))
            m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.WATER)
        Next

        For i = Relays.FEED1 To Relays.FEED4
            '' (PREV_PREV_replaced frm&array size ) 'using relays layout 
            Utilities.SearchedValue = i
            If Not Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                Continue For
            End If
            m_intTableTotalColumns += 1
            m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
            m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.FEED1))
            m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.FEED)
        Next

        For i = Relays.AUGER1 To Relays.AUGER4
            '' (PREV_PREV_replaced frm&array size ) 'using relays layout 
            Utilities.SearchedValue = i
            If Not Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                Continue For
            End If
            m_intTableTotalColumns += 1
            m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
            m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.AUGER1))
            m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.AUGER)
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try

            Dim curr_feed As Integer  'current feed or auger relay
            Dim m As Integer
            Dim i As Integer 'relay 
            Dim relay_value As Integer
            Dim col_id As Integer

            For m = 0 To m_intTableTotalRows - 1 'rows

                ' Grid row m is stored in element m + 1 of m_structWaterFeed.
                m_structWaterFeed(m + 1).Day = CShort(dg_table(m, 0))
                m_structWaterFeed(m + 1).Time = FromTimeToNum(dg_table(m, 1))

                curr_feed = 0

                'Initialize current row
                m_structWaterFeed(m + 1).Water = 0
                m_structWaterFeed(m + 1).Feed = 0
                m_structWaterFeed(m + 1).Auger = 0

                ' Relay columns start at index 2, after Day and Time, so curr_feed, the position
                ' in the parallel lists, always equals i - 2.
                For i = 2 To m_intTableTotalColumns - 1
                    relay_value = m_intListRelayColumnsValuesMask(curr_feed)

                    col_id = i

                    ' Only a cell that reads exactly "False" clears the relay, and any other value
                    ' adds its mask. For example, with WATER1 and WATER3 present and only the
                    ' WATER3 cell False, Water becomes RELAYS_PRESENT_MASK(0).
                    If dg_table(m, col_id) = "False" Then
                        relay_value = 0
                    End If

                    Select Case m_intListColumnRelayType(curr_feed)
                        Case COLUMN_RELAY_TYPE.WATER
                            m_structWaterFeed(m + 1).Water += relay_value

                        Case COLUMN_RELAY_TYPE.FEED
                            m_structWaterFeed(m + 1).Feed += relay_value

                        Case COLUMN_RELAY_TYPE.AUGER
                            m_structWaterFeed(m + 1).Auger += relay_value

                    End Select

                    curr_feed += 1

                Next
            Next m
        Catch ex As Exception
            Throw
        End Try

    End Sub

End Class
