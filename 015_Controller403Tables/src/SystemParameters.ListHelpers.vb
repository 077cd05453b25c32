' Helper routines for SystemParameters that work on lists. FindValueIndexInArray tests one element
' against the SearchedValue member, and change_array_content replaces a list's whole contents with
' the given strings.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMexEx
Imports System.Collections.Generic
Imports SolnoLio
Imports ZalviNo
Imports Ralsator

Partial Public Class SystemParameters : Inherits cPlatinumTable

    ''' <summary>
    ''' Has the shape of a list search predicate; strings match case-insensitively through ToLower,
    ''' combo_def items match when grid_row equals SearchedValue, and any other type uses a
    ''' late-bound equality test.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        '/////////////////////////////////////////////////
        '/////////////////////////////////////////////////
        Dim tmp_loc_def As combo_def

        Select Case s.GetType.Name
            Case "String"
                If s.ToLower = SearchedValue.ToLower Then
                    Return True

                End If
            Case "combo_def"
                tmp_loc_def = s

                If tmp_loc_def.grid_row = SearchedValue Then
                    Return True
                End If
            Case Else
                If s = SearchedValue Then
                    Return True
                End If

        End Select

        Return False
    End Function

    ''' <summary>
    ''' Clears the list, then inserts each new element at its own index, so the list ends up holding
    ''' exactly new_elements in order; an empty ParamArray leaves it empty.
    ''' </summary>
    Private Sub change_array_content(ByRef target_array As List(Of String),
                                     ByVal ParamArray new_elements() As String)
        '/////////////////////////////////////////////////
        Dim index As Integer
        '/////////////////////////////////////////////////
        target_array.RemoveRange(0, target_array.Count)

        For index = 0 To new_elements.Length - 1
            target_array.Insert(index, new_elements(index))
        Next

    End Sub
End Class
