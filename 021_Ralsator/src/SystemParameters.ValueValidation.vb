Option Strict Off
Option Explicit On
Imports SolnoLio
Imports DalnoMex
Imports System.Collections.Generic

Partial Public Class SystemParameters
	Inherits cPlatinumTable

#Region "Private Declare varibales:"
#End Region

#Region "Virtual override methods:"

    ''' <summary>
    ''' Versions 5 and 6 share the Ver5S check in summer mode, and version 7 and above use the Ver7
    ''' checks. Versions below 5 get no validation at all, so any value is accepted.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' The method enables the Controller to validate cell value.         

        If Me.Table_Version = 5 Then
            ' select minimum or summer vent mode:
            If Me.m_enumVentMode = VentMode.Minimum Then
                Me.ValueValidationVer5P(row_num, col_num, dg_table)
            Else
                Me.ValueValidationVer5S(row_num, col_num, dg_table)
            End If
        ElseIf Me.Table_Version = 6 Then
            ' select minimum or summer vent mode:
            If Me.m_enumVentMode = VentMode.Minimum Then
                Me.ValueValidationVer6P(row_num, col_num, dg_table)
            Else
                Me.ValueValidationVer5S(row_num, col_num, dg_table)
            End If 
        ElseIf Me.Table_Version >= 7 Then
            ' select minimum or summer vent mode:
            If Me.m_enumVentMode = VentMode.Minimum Then
                Me.ValueValidationVer7P(row_num, col_num, dg_table)
            Else
                Me.ValueValidationVer7S(row_num, col_num, dg_table)
            End If
        End If

    End Sub

    Private Sub ValueValidationVer5P(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table, header_rows)
    End Sub

    Private Sub ValueValidationVer5S(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table, header_rows)
    End Sub

    Private Sub ValueValidationVer6P(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table, header_rows)
    End Sub

    Private Sub ValueValidationVer7P(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table, header_rows_list)
    End Sub

    Private Sub ValueValidationVer7S(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationByRow(row_num, col_num, dg_table, header_rows_list)
    End Sub

    ''' <summary>
    ''' Header rows take no value. An emptied cell gets back its last accepted value. A cell that
    ''' held a number must get a number, one that held a time (HH:MM) a time; a combo cell holds
    ''' its text and is taken as chosen. A rejected entry gives back the last accepted value.
    ''' </summary>
    Private Sub ValueValidationByRow(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByVal headers As IEnumerable)
        If headers IsNot Nothing Then
            For Each header_row In headers
                If CInt(header_row) = row_num Then Exit Sub
            Next
        End If
        Dim value As Object = dg_table(row_num, col_num)
        Dim last_value As Object = help_array(row_num, col_num)
        If value.ToString = "" Then
            dg_table(row_num, col_num) = last_value
            Exit Sub
        End If
        Dim accepted As Boolean = True
        If IsNumeric(last_value) Then
            accepted = IsNumeric(value)
        ElseIf IsTimeOfDay(last_value) Then
            accepted = IsTimeOfDay(value)
        End If
        If accepted Then
            help_array(row_num, col_num) = value
        Else
            dg_table(row_num, col_num) = last_value
        End If
    End Sub



#End Region

#Region "Other Class's Properties and Methods:"

    ''' <summary>
    ''' Maps 0 to "none", 1 to 20 to a tunnel fan and 21 to 30 to an exhaust fan, with the number
    ''' appended. Any other value leaves the result as Nothing.
    ''' </summary>
    Private Function Get2ndPressureString() As String
        Select Case m_objSystemParameters.Pressure.SecondPressureFan
            Case 0
                Get2ndPressureString = Language.Item("Relay_layout_None")
            Case 1 To 20
                Get2ndPressureString = Language.Item("Relay_layout_TunnelFan") & m_objSystemParameters.Pressure.SecondPressureFan
            Case 21 To 30
                Get2ndPressureString = Language.Item("Relay_layout_ExhFan") & m_objSystemParameters.Pressure.SecondPressureFan
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' SearchedValue must be set before this is called. Strings compare case-insensitively,
    ''' combo_def compares its grid_row, and other types use a late-bound "=".
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        ' The method tries to find the required value among the values stored in s variable
        ' which can, for example, be an array
        ' returns true if the searched parameter was found and false otherwize 

        Select Case s.GetType.Name
            Case "String" ' only strings are to be converted to lower case, others are not:                                
                FindValueIndexInArray = (s.ToLower = SearchedValue.ToLower)
            Case "combo_def"
                Dim cb As combo_def = s
                FindValueIndexInArray = (cb.grid_row = SearchedValue)
            Case Else
                FindValueIndexInArray = (s = SearchedValue)
        End Select
    End Function
    ''' <summary>
    ''' The list is emptied and refilled in place rather than replaced, so every holder of this list
    ''' object sees the new contents.
    ''' </summary>
    Private Sub change_array_content(ByRef target_array As List(Of String), _
                                            ByVal ParamArray new_elements() As String)
        ' The method changes individual cell's content in a datatable 
        ' this method is used mostly in cases of combobox where common contents 
        ' of column 1 needs to be changed according to a specific choice
        target_array.RemoveRange(0, target_array.Count)
        For i = 0 To new_elements.Length - 1
            target_array.Insert(i, new_elements(i))
        Next
    End Sub
#End Region

End Class
