' Builds a read-only summary of versions and run time from other table objects rather than from
' its own data: ReadData returns True and CopyData does nothing. InitializeTable picks LpcVersion,
' TestVersion, DayRunTime, MinuteRunTime and SwitchCards out of the related objects by type name.
' ConvertDataFromStructureToDataTable reads from all five of them, so InitializeTable must have
' run with each one present.
Imports DalnoMex
Imports SolnoLio

Public Class VersionsDisplay
    Inherits cPlatinumTable

    Private m_objLpcVersion As LpcVersion
    Private m_objTestVersion As TestVersion
    Private m_objDayRunTime As DayRunTime
    Private m_objMinuteRunTime As MinuteRunTime
    Private m_objSwitchCards As SwitchCards

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim i As Integer

        For i = 0 To _RelatedObjects.Count - 1
            ' Matching uses the exact runtime type name, so a subclass with a different name is
            ' skipped, and if a type appears twice the later object wins.
            Select Case _RelatedObjects(i).GetType.Name
                Case "LpcVersion"
                    m_objLpcVersion = _RelatedObjects(i)
                Case "TestVersion"
                    m_objTestVersion = _RelatedObjects(i)
                Case "DayRunTime"
                    m_objDayRunTime = _RelatedObjects(i)
                Case "MinuteRunTime"
                    m_objMinuteRunTime = _RelatedObjects(i)
                Case "SwitchCards"
                    m_objSwitchCards = _RelatedObjects(i)
            End Select

        Next

        ' Language comes from SwitchCards, so a SwitchCards object must be among the related
        ' objects or this line throws on Nothing.
        Language = m_objSwitchCards.LangCollection

    End Sub
    ''' <summary>
    ''' Returns True without reading anything; the values shown come from the related objects.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        Return True
    End Function

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        Return True
    End Function

    '''
    ''' <summary>
    ''' Fixed number of colums and rows for table defined here. For those with flexible number of columns see special Overrides Function for
    ''' XXXclass_flexible.
    ''' This function must be overriden in all classes and should containd code similar to this example:
    ''' m_intTableTotalColumns = MN_CAL_DISPLAY_X
    ''' m_intTableTotalRows = MN_CAL_DISPLAY_Y
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        ' Row 0 is the software version, row 1 the communication version, rows 2 to 5 card types 1
        ' to 4, and row 6 the run time.
        m_intTableTotalRows = 7
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i, j As Integer
        Dim min_version, max_version As Short

        min_version = 0
        max_version = 0
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PP_New_Version" & i), i, 0)
        Next
        ' For each card type j from 1 to 4, scans slots 1 to 16. It collects the LpcVersion values
        ' of slots whose SwitchCards type is j and shows their range in row j + 1.
        For j = 1 To 4
            min_version = 0
            max_version = 0

            For i = 0 To 15
                If CInt(m_objSwitchCards.Card_Index(i + 1)) = j Then
                    ' The first nonzero version seeds both min and max, so a version of 0 never
                    ' becomes a bound.
                    If (min_version = 0 And max_version = 0) And m_objLpcVersion.Card_Index(i + 1) <> 0 Then
                        min_version = m_objLpcVersion.Card_Index(i + 1)
                        max_version = m_objLpcVersion.Card_Index(i + 1)
                    End If
                    ' A bitwise And of the version with the Boolean comparison (True is -1, False
                    ' is 0) acts as "version nonzero and below min_version".
                    If m_objLpcVersion.Card_Index(i + 1) And m_objLpcVersion.Card_Index(i + 1) < min_version Then
                        min_version = m_objLpcVersion.Card_Index(i + 1)
                    End If
                    If m_objLpcVersion.Card_Index(i + 1) And m_objLpcVersion.Card_Index(i + 1) > max_version Then
                        max_version = m_objLpcVersion.Card_Index(i + 1)
                    End If

                End If
            Next
            ' When no slot of this type has a nonzero version, the row shows - - - -.
            If min_version = 0 And max_version = 0 Then
                dg_table.AddData("- - - -", j + 1, 1)
            Else
                If min_version <> max_version Then
                    dg_table.AddData(String.Format("{0:00}", min_version), j + 1, 1)
                End If
                ' Differing bounds are written as min first, then read back and extended. For
                ' example, versions 5, 3 and 7 give "03-07", while equal bounds give just "05".
                If min_version <> 0 And min_version <> max_version Then
                    dg_table.AddData(dg_table(j + 1, 1, -1) & "-" & String.Format("{0:00}", max_version), j + 1, 1)
                Else
                    dg_table.AddData(String.Format("{0:00}", max_version), j + 1, 1)
                End If
            End If

        Next

        dg_table.AddData(m_objTestVersion.DisplaySoftVersion, 0, 1)
        dg_table.AddData(m_objTestVersion.DisplayCommVersion, 1, 1)
        ' Minutes become whole hours by removing the remainder first: 135 minutes gives (135 - 15)
        ' / 60 = 2.
        dg_table.AddData(CStr(m_objDayRunTime.Item) & "-" & Language("PP_Version6") & "  ,  " & (m_objMinuteRunTime.Item - (m_objMinuteRunTime.Item Mod 60)) / 60 & "-" & Language("PP_Version5"), 6, 1)

    End Sub


End Class
