Imports System.Reflection

''' <summary>
''' Preferences: every setting of config_set.Preferences_set (communication with modem, internet and
''' common parameters, and the general ones), one row each, edited in place. OK writes the values
''' back and saves Config.xml.
''' </summary>
Public Class frmNewPreferences
    Inherits System.Windows.Forms.Form

    Private grdSettings As New DataGridView
    Private WithEvents btnOk As New Button
    Private WithEvents btnCancel As New Button
    ''' <summary>
    ''' The fields from the Preferences structure down to each setting, by row.
    ''' </summary>
    Private m_listPaths As New List(Of FieldInfo())

    Public Sub New()
        Me.ClientSize = New Size(520, 420)
        grdSettings.SetBounds(12, 12, 496, 360)
        grdSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        grdSettings.AllowUserToAddRows = False
        grdSettings.RowHeadersVisible = False
        grdSettings.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grdSettings.Columns.Add("Setting", "Setting")
        grdSettings.Columns.Add("Value", "Value")
        grdSettings.Columns(0).ReadOnly = True
        btnOk.SetBounds(352, 385, 75, 25)
        btnCancel.SetBounds(433, 385, 75, 25)
        btnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {grdSettings, btnOk, btnCancel})
    End Sub

    Private Sub frmNewPreferences_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Preferences")
        btnOk.Text = Language("COMMON_OK")
        btnCancel.Text = Language("COMMON_Cancel")
        AddRows(config_set.Preferences_set, New List(Of FieldInfo))
    End Sub

    ''' <summary>
    ''' One row a setting: numbers, text, yes/no and enums; structures are walked into.
    ''' </summary>
    Private Sub AddRows(ByVal Value As Object, ByVal Path As List(Of FieldInfo))
        For Each field As FieldInfo In Value.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)
            Dim fieldPath As New List(Of FieldInfo)(Path)
            fieldPath.Add(field)
            Dim fieldValue As Object = field.GetValue(Value)
            If IsSetting(field.FieldType) Then
                grdSettings.Rows.Add(String.Join(".", fieldPath.Select(Function(f) f.Name)), If(fieldValue, "").ToString)
                m_listPaths.Add(fieldPath.ToArray)
            ElseIf field.FieldType.IsValueType AndAlso Not field.FieldType.IsPrimitive Then
                AddRows(fieldValue, fieldPath)
            End If
        Next
    End Sub

    Private Shared Function IsSetting(ByVal FieldType As Type) As Boolean
        Return FieldType.IsPrimitive Or FieldType.IsEnum Or FieldType Is GetType(String) Or FieldType Is GetType(Decimal)
    End Function

    ''' <summary>
    ''' Sets one setting inside the boxed structure, storing each changed inner structure back. The boxes
    ''' are held as ValueType: VB copies a structure boxed in an Object at each pass.
    ''' </summary>
    Private Shared Sub SetValue(ByVal Owner As ValueType, ByVal Path() As FieldInfo, ByVal Index As Integer, ByVal Text As String)
        Dim field As FieldInfo = Path(Index)
        If Index = Path.Length - 1 Then
            Dim newValue As Object
            If field.FieldType.IsEnum Then
                newValue = [Enum].Parse(field.FieldType, Text)
            Else
                newValue = Convert.ChangeType(Text, field.FieldType)
            End If
            field.SetValue(Owner, newValue)
        Else
            Dim inner As ValueType = CType(field.GetValue(Owner), ValueType)
            SetValue(inner, Path, Index + 1, Text)
            field.SetValue(Owner, inner)
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim boxed As ValueType = config_set.Preferences_set
        For i As Integer = 0 To m_listPaths.Count - 1
            Try
                SetValue(boxed, m_listPaths(i), 0, CStr(grdSettings.Rows(i).Cells(1).Value))
            Catch ex As Exception
                MessageBox.Show(grdSettings.Rows(i).Cells(0).Value & ": " & ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
        Next
        config_set.Preferences_set = CType(boxed, Preferences)
        config_set.Save()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
