' Adjusts the generic Setup table for two controller families. SetupBroiler turns the
' natural-ventilation value cell into a combo box. It uses Table_Version and PlatinumType to
' decide whether the combo items and the shown value come from the Yes/No texts or from the
' NaturalVent texts. PrepareGridForDisplay and ConvertDataFromStructureToDataTable must make the
' same choice, so that the shown value is one of the items. SetupLayers moves the tunnel and
' history-resolution rows and, in table version 1, drops one row.
Imports DalnoMex
Imports ControllerConfiguration
Imports ControllerConfiguration.clsControllerConfiguratorManager

Public Class SetupBroiler
    Inherits Setup


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        PrepareGridForDisplay = MyBase.PrepareGridForDisplay(dg_display)
        dg_display.CellPresentation(m_intNaturalVentilationRow, 1) = New DataGridViewComboBoxCell
        ' Table versions other than 1, 2 and 3 still get the combo cell but have no items added.
        Select Case Table_Version
            Case 1
                For Each ItemNum As YES_NO In [Enum].GetValues(GetType(YES_NO))
                    dg_display.ComboCellList(m_intNaturalVentilationRow, 1) = Language("PP_Yes_No" + CStr(ItemNum))
                Next
            Case 2, 3
                Select Case PlatinumType
                    ' In versions 2 and 3, the CV broilers, the breeders and BlueLineTunnel use
                    ' Yes/No, and every other type uses the NaturalVent list.
                    Case DalnoMex.ControllerType.Broiler_CV, DalnoMex.ControllerType.Broiler_CV_Tunnel, DalnoMex.ControllerType.Breeder, DalnoMex.ControllerType.Breeder_With_Limit, DalnoMex.ControllerType.Breeder_without_Rain, DalnoMex.ControllerType.BlueLineTunnel
                        For Each ItemNum As YES_NO In [Enum].GetValues(GetType(YES_NO))
                            dg_display.ComboCellList(m_intNaturalVentilationRow, 1) = Language("PP_Yes_No" + CStr(ItemNum))
                        Next
                    Case Else
                        For Each ItemNum As NaturalVent In [Enum].GetValues(GetType(NaturalVent))
                            dg_display.ComboCellList(m_intNaturalVentilationRow, 1) = Language("PP_NaturalVentCombo" + CStr(ItemNum))
                        Next
                End Select
        End Select

        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        MyBase.ConvertDataFromStructureToDataTable(dg_table)

        Select Case Table_Version
            Case 1
                ' The stored NaturalVentilation number is appended to the language key, so a value
                ' of 1 shows the text of PP_Yes_No1.
                dg_table.AddData(Language("PP_Yes_No" + CStr(m_objProgramSetup.NaturalVentilation)), m_intNaturalVentilationRow, 1)
            Case 2, 3
                ' This test and the nested one below choose Yes/No for the same types listed in
                ' PrepareGridForDisplay and NaturalVent for all others.
                If Not PlatinumType = DalnoMex.ControllerType.Breeder And Not PlatinumType = DalnoMex.ControllerType.Breeder_With_Limit And
                   Not PlatinumType = DalnoMex.ControllerType.Breeder_without_Rain And Not PlatinumType = DalnoMex.ControllerType.BlueLineTunnel Then
                    If PlatinumType = DalnoMex.ControllerType.Broiler_CV Or PlatinumType = DalnoMex.ControllerType.Broiler_CV_Tunnel Then
                        dg_table.AddData(Language("PP_Yes_No" + CStr(m_objProgramSetup.NaturalVentilation)), m_intNaturalVentilationRow, 1)
                    Else
                        dg_table.AddData(Language("PP_NaturalVentCombo" + CStr(m_objProgramSetup.NaturalVentilation)), m_intNaturalVentilationRow, 1)
                    End If
                Else
                    dg_table.AddData(Language("PP_Yes_No" + CStr(m_objProgramSetup.NaturalVentilation)), m_intNaturalVentilationRow, 1)
                End If
        End Select


        UpdateHelpArray(dg_table)
    End Sub
End Class

Public Class SetupLayers
    Inherits Setup

    ''' <summary>
    ''' VB runs the parameterless Setup constructor before these lines, so the row numbers set here
    ''' replace any set there.
    ''' </summary>
    Public Sub New()
        m_strListParamLanguage.Remove("PP_Instl_Setup9")
        m_intTunnelRow = 8
        m_intHistoryResolutionRow = 9
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                ' Version 1 tables have one row fewer than the base count.
                m_intTableTotalRows -= 1
        End Select
    End Sub

End Class
