' Holds the two reference values of the scales as UShort numbers and moves them through conv_buf
' for table version 1; higher versions copy nothing. CalibrationScalesFactor reads and writes the
' public ScaleRef_Struct and shows each value divided by 1000.
Imports DalnoMex

Public Class CalibrationScalesRef

    Inherits SolnoLio.cAC2000Table

    Public ScaleRef_Struct As ScalesRefstruct

    Public Sub New()

        MyBase.New()

        m_intTableCommandID = Tablesi.CalibrationScalesRef

        ScaleRef_Struct.Init()

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version > 1 Then
            Exit Sub
        End If

        'VERSION 1
        CopyDataVer1(data_direction)

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim Offset As Integer = 1

        ' The loop follows the array length set by Init, so it copies two elements starting at
        ' offset 1.
        For i As Integer = 0 To ScaleRef_Struct.Scale_Ref.Length - 1
            Utilities.ElementConverter(conv_buf, ScaleRef_Struct.Scale_Ref(i), data_direction, Offset, IsBigEndian)
        Next

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, TableCaption, 34)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

    Public Structure ScalesRefstruct

        Dim Scale_Ref() As UShort
        ''' <summary>
        ''' The constructor calls this; until then Scale_Ref is Nothing and CopyData would have no
        ''' array to walk.
        ''' </summary>
        Public Sub Init()
            ReDim Scale_Ref(1)
        End Sub

    End Structure

End Class
