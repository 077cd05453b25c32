' Holds the breeder bird-scale settings table: one weighing-method byte followed by one gender
' byte per scale, moved between the controller buffer and a two-column grid. InitializeTable picks
' the scale count from m_intMemoryVersion and m_enumPlatinumType and then allocates the gender
' array, so it must run before CopyData, the grid methods or UpdateStruct use TotalScale. CopyData
' reads or writes the fields in buffer order, ConvertDataFromStructureToDataTable turns the stored
' numbers into grid text, and UpdateStruct copies edited grid values back into ScaleSetting.
' SetRowsAndColsNum repeats the same version and type test to size the grid at one row per scale
' plus one.
Imports System.Windows.Forms
Imports DalnoMex

Public Class BirdScaleSettingBreeder
    Inherits cPlatinumProTable
    Public ScaleSetting As ScaleSetting_Struct
    Private TotalScale As Byte

    Public Sub New()
        m_intTableCommandID = 99
        _ShowColumnsHeader = False
        enable_send_to = True

        m_boolReadTableSizeFromController = True
    End Sub
#Region "Structures"
    Public Class ScaleSetting_Struct
        Public WeightMethod As Byte
        Public ScaleGender() As Byte

        ''' <summary>
        ''' Allocates ScaleGender with exactly TotalScale entries (upper bound TotalScale - 1), so
        ''' its size matches the loops that index it by scale.
        ''' </summary>
        Public Sub New(TotalScale As Byte)
            ReDim ScaleGender(TotalScale - 1)
        End Sub
    End Class
#End Region
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Memory versions 1 to 25 give two scales for types 1101-1103, 1107-1110 and 1118, and
        ' four for every other type; any other version gives four. Example: type 1108 at version
        ' 12 gives TotalScale 2.
        Select Case m_intMemoryVersion
            Case 1 To 25
                Select Case m_enumPlatinumType
                    Case 1101 To 1103, 1107 To 1110, 1118
                        TotalScale = 2
                    Case Else
                        TotalScale = 4
                End Select

            Case Else
                TotalScale = 4
        End Select

        'initialize ScaleGender array based on scale number 
        ScaleSetting = New ScaleSetting_Struct(TotalScale)

    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' The same bufferIndex, starting at 1, is handed to each call in turn, so the call order
        ' here is the buffer layout: WeightMethod first, then the gender of scale 1, scale 2 and
        ' so on.
        Dim bufferIndex As Integer = 1
        Utilities.ElementConverterA(conv_buf, ScaleSetting.WeightMethod, data_direction, bufferIndex)

        For scaleIndex As Byte = 0 To (TotalScale - 1)
            Utilities.ElementConverterA(conv_buf, ScaleSetting.ScaleGender(scaleIndex), data_direction, bufferIndex)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Byte
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell()
        dg_display.ComboCellList(0, 1) = Language("WeightMethod0")
        dg_display.ComboCellList(0, 1) = Language("WeightMethod1")

        ' Rows 1 to TotalScale each get a two-item combo; row 0 holds the weighing method, which
        ' is why scale rows are offset by one.
        For i = 0 To TotalScale - 1
            dg_display.CellPresentation(i + 1, 1) = New DataGridViewComboBoxCell()
            dg_display.ComboCellList(i + 1, 1) = Language("PP_Female")
            dg_display.ComboCellList(i + 1, 1) = Language("PP_Male")
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case m_intMemoryVersion
            Case 1 To 25
                Select Case m_enumPlatinumType
                    Case 1101 To 1103, 1107 To 1110, 1118
                        ' Kept in step with InitializeTable: 3 rows for the two-scale types and 5
                        ' for four scales, one row per scale plus the weighing-method row.
                        m_intTableTotalRows = 3
                    Case Else
                        m_intTableTotalRows = 5
                End Select
            Case Else
                m_intTableTotalRows = 5
        End Select

        m_intTableTotalColumns = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("WeightMethod")

        Dim i As Byte
        For i = 0 To TotalScale - 1
            dg_table(i + 1, 0) = Language("PP_Scale") & " " & i + 1
        Next

        ' The stored number is appended to a text key, so a WeightMethod of 1 shows the text for
        ' "WeightMethod1", the key used for the second combo entry; a scale gender of 0 shows the
        ' text for "HotKeyBirdScaleBreeder0".
        dg_table(0, 1) = Language("WeightMethod" & ScaleSetting.WeightMethod)
        For i = 0 To TotalScale - 1
            dg_table(i + 1, 1) = Language("HotKeyBirdScaleBreeder" & ScaleSetting.ScaleGender(i))
        Next

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Values are read from the display grid rather than dg_table; display row i + 1 maps back
        ' to ScaleGender(i).
        ScaleSetting.WeightMethod = dg_display.Item(0, 1)

        For i As Byte = 0 To TotalScale - 1
            ScaleSetting.ScaleGender(i) = dg_display.Item(i + 1, 1)
        Next

    End Sub

End Class
