' Compares two objects for sorting, either directly or by the value of a public field named in the
' constructor, read through reflection. Nothing sorts before any value, both for the objects
' themselves and for the field values. The last step uses late-bound > and < on Object, so both
' values must be of types Visual Basic can compare at run time.
Option Explicit On
Imports System.Reflection

Public Class object_comparer
    Implements IComparer(Of Object)
    ''' <summary>
    ''' An empty name means the objects themselves are compared.
    ''' </summary>
    Private compered_member As String
    Private x_val As Object
    Private y_val As Object


    Public Sub New()
        compered_member = ""
    End Sub

    Public Sub New(comper_member As String)
        compered_member = comper_member
    End Sub


    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
        If y Is Nothing And x Is Nothing Then Return 0
        If y Is Nothing Then Return 1
        If x Is Nothing Then Return -1

        x_val = Nothing
        y_val = Nothing

        ' check if compared value is sub member 
        If compered_member <> "" Then
            'look only for public fields
            If y.GetType().GetFields().Length > 0 Then
                ' This branch runs only when y's type has public fields. When neither type has a
                ' field with that name, both values stay Nothing and the pair compares equal.
                Dim down_y As Type = y.GetType()
                Dim down_x As Type = x.GetType()
                Dim props() As FieldInfo = down_y.GetFields


                For Each obj As MemberInfo In props
                    If obj.Name = compered_member Then
                        y_val = CType(obj, FieldInfo).GetValue(y)
                    End If
                Next

                For Each obj As MemberInfo In down_x.GetFields
                    If obj.Name = compered_member Then
                        x_val = CType(obj, FieldInfo).GetValue(x)
                    End If
                Next

            End If
        Else
            x_val = x
            y_val = y
        End If


        ' The same Nothing ordering as above, applied to the field values.
        If y_val Is Nothing And x_val Is Nothing Then Return 0
        If y_val Is Nothing Then Return 1
        If x_val Is Nothing Then Return -1

        ' For example, field values 3 and 5 give -1; values that Visual Basic cannot compare
        ' throw.
        If (x_val > y_val) Then
            Return 1
        ElseIf (x_val < y_val) Then
            Return -1
        Else
            Return 0
        End If

    End Function
End Class
