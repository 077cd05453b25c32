' Builds a read-only grid of seven rows and two columns showing the software version, the version
' range for each of four card types and the run time in days and hours. InitializeTable gathers
' its objects by type name and then takes the language collection from the switch cards, so a
' SwitchCards object must be among the related objects. ReadData reads nothing, and
' ConvertDataFromStructureToDataTable builds every cell from objects already held. UpdateStruct
' and ValueValidation are empty.
Imports SolnoLio
Imports DalnoMex
Public Class VersionsDisplay

    Inherits cPlatinumTable

#Region "Declarations"

    Private m_objLpc As LpcVersion
    Private m_objVer As SolnoLio.Version
    Private m_objDayRunTime As DayRunTime
    Private m_objMinuteRunTime As MinuteRunTime
    Private m_objSwitches As SwitchCards
#End Region

    Sub New()
        ' Headers stay hidden; row labels from the language collection fill column 0 instead.
        Me._ShowColumnsHeader = False
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Int32 = 0 To Me._RelatedObjects.Count - 1

            Select Case Me._RelatedObjects(i).GetType().Name

                Case "LpcVersion"
                    Me.m_objLpc = Me._RelatedObjects(i)

                Case "Version"
                    Me.m_objVer = Me._RelatedObjects(i)

                Case "DayRunTime"
                    Me.m_objDayRunTime = Me._RelatedObjects(i)

                Case "MinuteRunTime"
                    Me.m_objMinuteRunTime = Me._RelatedObjects(i)

                Case "SwitchCards"
                    Me.m_objSwitches = Me._RelatedObjects(i)

            End Select

        Next

        ' Runs after the loop; with no SwitchCards among the related objects, m_objSwitches is
        ' Nothing and this line throws.
        Me.Language = Me.m_objSwitches.LangCollection
    End Sub

#Region "Read Write Data"

    Public Overrides Function ReadData(ByVal Primary As Byte, _
                                              ByVal Offset As UInt16) As Boolean
        ' Returns True without reading anything, whatever Primary and Offset are.
        Return True
    End Function
#End Region

#Region "Display"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        Return True

    End Function

#End Region

#Region "Size Struct"
    Public Overrides Sub SetRowsAndColsNum()

        Me.m_intTableTotalRows = 7
        Me.m_intTableTotalColumns = 2

    End Sub


#End Region

#Region "Convertion From Struct to Datatable"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Int32
        Dim Cardtype As Int32
        Dim MaxVersion As Int16 = 0
        Dim MinVersion As Int16 = 0


        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Me.Language("PPE_New_Version" & CStr(i)), i, 0)
        Next

        ' Card types 1 to 4 fill rows 2 to 5, and both values restart at 0 for each type.
        For Cardtype = 1 To 4

            MaxVersion = 0
            MinVersion = 0

            For i = 0 To 7
                If m_objSwitches.CardsType(i + 1) = Cardtype Then

                    ' As an operand of And, a nonzero version counts as true and zero as false, so
                    ' slots reporting version 0 never change either value.
                    If (MaxVersion = 0 And MinVersion = 0) And m_objLpc.NumOfVersions(i + 1) Then
                        MaxVersion = m_objLpc.NumOfVersions(i + 1)
                        MinVersion = m_objLpc.NumOfVersions(i + 1)
                    End If

                    ' Because of the comparisons used, MaxVersion ends as the smallest nonzero
                    ' version among cards of this type and MinVersion as the largest; versions 3,
                    ' 5 and 4 leave MaxVersion 3 and MinVersion 5.
                    If m_objLpc.NumOfVersions(i + 1) And m_objLpc.NumOfVersions(i + 1) < MaxVersion Then 'take the max valid version
                        MaxVersion = m_objLpc.NumOfVersions(i + 1)
                    End If

                    If m_objLpc.NumOfVersions(i + 1) And m_objLpc.NumOfVersions(i + 1) > MinVersion Then 'take the min valid version
                        MinVersion = m_objLpc.NumOfVersions(i + 1)
                    End If

                End If

            Next

            If MaxVersion = 0 And MinVersion = 0 Then 'no cards
                dg_table.AddData("- - - -", Cardtype + 1, 1)

            Else

                If MaxVersion <> MinVersion Then
                    ' This write is read back by the next If; with 3 and 5 the cell becomes 03 and
                    ' then 03-05.
                    dg_table.AddData(String.Format("{0:00}", MaxVersion), Cardtype + 1, 1)
                End If

                If MaxVersion <> 0 And MaxVersion <> MinVersion Then
                    dg_table.AddData(dg_table(Cardtype + 1, 1, -1) & "-" & String.Format("{0:00}", MinVersion), Cardtype + 1, 1)
                Else
                    ' Equal values mean a single distinct version, printed once, for example 04.
                    dg_table.AddData(String.Format("{0:00}", MinVersion), Cardtype + 1, 1)

                End If

            End If

        Next

        'Version 1 struct
        'Major taken from "Version Struct" 
        'Minor taken from "Version Struct" 
        'Revision taken from "Version Struct"
        dg_table.AddData(Me.m_objVer.VerSoftMajor & "." & String.Format("{0:00}", Me.m_objVer.VerSoftMinor) & "  r" & String.Format("{0:00}", Me.m_objVer.VerSoftRevision), 0, 1)

        ' Row 0, written just above, reads 2.05  r03 for major 2, minor 5 and revision 3, and row
        ' 1 stays blank. In row 6, CInt rounds minutes over 60 to the nearest hour with halves
        ' going to even, so 150 minutes shows 2.
        dg_table.AddData("", 1, 1)

        'Version 7 struct
        dg_table.AddData(CInt(m_objDayRunTime.Item) & "-" & Me.Language("PPE_Days") & "  ,  " & CInt(Me.m_objMinuteRunTime.Item / 60) & "-" & Me.Language("PPE_Hours"), 6, 1)  ' Days and Hours   

    End Sub

#End Region

#Region "Update Struct"

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                      ByRef dg_display As datagridDisplay, _
                                      Optional ByRef AbortTransmit As Boolean = False)


    End Sub

#End Region

#Region "DataValidation"


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, _
                                              ByVal col_num As Integer, _
                                              ByRef dg_table As datagridTable)


    End Sub


#End Region


End Class
