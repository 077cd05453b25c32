' Copies the zone inlet settings from an edited grid into the vent-and-curtain-levels object that
' matches the controller's memory version. It also builds a display label for the second pressure
' fan and supplies two small helpers, one for searching lists and one for replacing combo item
' lists. UpdateZoneInletStruct reads each value by its grid name, either through
' GetValueFromGridByName or through a row lookup in the display grid, so dg_table and dg_display
' must describe the same rows. FindValueIndexInArray compares each item against the shared
' SearchedValue field, which must be set before the function is used as a search predicate.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports DalnoMex
Imports System.Convert
Imports DalnoMex.Utilities


Partial Public Class SystemParameters
    Inherits cPlatinumProTable

#Region "Declarations"
#End Region

#Region "Update"


    ''' <summary>
    ''' Each memory version range writes to a different object. Fields that only later layouts carry
    ''' appear only in the later cases, so a new field must be added to every case whose object has
    ''' it.
    ''' </summary>
    Protected Sub UpdateZoneInletStruct(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Select Case m_intMemoryVersion
            Case 1 To 16
                m_objSys_VentAndCurtainLevels.m_structZoneInletSet.Compensation = GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevels.m_structZoneInletSet.CompensationDelay = GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay", 0, 0, Nothing)
                ' Only Hysteresis goes through DiffToTransmit before it is stored; the other
                ' values are stored as read.
                m_objSys_VentAndCurtainLevels.m_structZoneInletSet.Hysteresis = DiffToTransmit(GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevels.m_structZoneInletSet.MaxCompnsationOpening = GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening", 0, 0, Nothing)
                ' IsByPosition is taken from column 1 of the display grid, at the row found by
                ' name, rather than through GetValueFromGridByName.
                m_objSys_VentAndCurtainLevels.m_structZoneInletSet.IsByPosition = dg_display.Item(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition", 0, Nothing), 1)
                ' NumStepsToCalib is set only for versions 1 to 10, so versions 11 to 16 leave its
                ' current value untouched.
                Select Case m_intMemoryVersion
                    Case 1 To 10
                        m_objSys_VentAndCurtainLevels.m_structZoneInletSet.NumStepsToCalib = GetValueFromGridByName(dg_table, "m_structZoneInletSet.numStepsToCalib", 0, 0, Nothing)
                End Select

            ' Version 17 has no NumStepsToCalib assignment.
            Case 17
                m_objSys_VentAndCurtainLevelsNew.m_structZoneInletSet.Compensation = GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsNew.m_structZoneInletSet.CompensationDelay = GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsNew.m_structZoneInletSet.Hysteresis = DiffToTransmit(GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsNew.m_structZoneInletSet.MaxCompnsationOpening = GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsNew.m_structZoneInletSet.IsByPosition = dg_display.Item(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition", 0, Nothing), 1)

            Case 18 To 23
                m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.Compensation = GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.CompensationDelay = GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.Hysteresis = DiffToTransmit(GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.MaxCompnsationOpening = GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.IsByPosition = dg_display.Item(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition", 0, Nothing), 1)

            ' Case Else also catches versions below 1, not only those above 23. This case alone
            ' adds AbsMinPosition and MotorDelay.
            Case Else ' table version 7 or greater
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.Compensation = GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.CompensationDelay = GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.Hysteresis = DiffToTransmit(GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis", 0, 0, Nothing))
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.MaxCompnsationOpening = GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening", 0, 0, Nothing)
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.IsByPosition = dg_display.Item(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition", 0, Nothing), 1)
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.AbsMinPosition = dg_display.Item(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.AbsMinPosition", 0, Nothing), 1)
                ' MotorDelay is converted explicitly with CLng, so a non-numeric grid value throws
                ' here.
                m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.MotorDelay = CLng(GetValueFromGridByName(dg_table, "m_structZoneInletSet.MotorDelay", 0, 0, Nothing))
        End Select
    End Sub


#End Region


    ''' <summary>
    ''' Maps the fan number to a label. 0 gives the "none" text. 1 to 20 give the tunnel fan text
    ''' with the number appended, so 5 becomes the tunnel label followed by 5. 21 to 30 give the
    ''' exhaust fan text with the number appended. Any other value returns an empty string.
    ''' </summary>
    Private Function Get2ndPressureString() As String
        Dim Convert_2nd_pressure As String = ""
        Select Case m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
            Case 0
                Convert_2nd_pressure = Language.Item("Relay_layout_None")
            Case 1 To 20
                Convert_2nd_pressure = Language.Item("Relay_layout_TunnelFan") & m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
            Case 21 To 30
                ' The raw number is appended without renumbering, so 25 shows as the exhaust label
                ' followed by 25.
                Convert_2nd_pressure = Language.Item("Relay_layout_ExhFan") & m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
        End Select

        Get2ndPressureString = Convert_2nd_pressure
    End Function


#Region "Declare"
    ''' <summary>
    ''' Used as a match predicate. Strings compare case-insensitively, combo_def items compare by
    ''' grid_row, and anything else uses late-bound equality. It returns False when nothing matches.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Select Case s.GetType.Name
            Case "String"
                If s.ToLower = SearchedValue.ToLower Then Return True
            Case "combo_def"
                If CType(s, combo_def).grid_row = SearchedValue Then Return True
            Case Else
                If s = SearchedValue Then Return True
        End Select
        Return False
    End Function

#End Region

#Region "change_array_content"
    ''' <summary>
    ''' The list is cleared and refilled in place, so every holder of this list reference sees the
    ''' new items. Passing no elements leaves the list empty.
    ''' </summary>
    Private Sub change_array_content(ByRef target_array As List(Of String), ByVal ParamArray new_elements() As String)
        'used to update the content of an array of combo items.
        target_array.RemoveRange(0, target_array.Count)
        ' Inserting at index i into the cleared list appends the items in the order given.
        For i = 0 To new_elements.Length - 1
            target_array.Insert(i, new_elements(i))
        Next
    End Sub

#End Region


End Class
