' Holds table classes that move controller settings between a raw byte buffer (conv_buf) and an
' editable two-column grid: a curtain level byte matrix, wind chill settings, and a 16-point curve
' with male and female variants. Each class derives from cAC2000Table, and its CopyData packs or
' unpacks fields into conv_buf in a fixed order starting at index 1, with the table version
' choosing the layout. In WindChillControl, ConvertDataFromStructureToDataTable fills the grid and
' snapshots it into help_array, ValueValidation checks each edit and reverts to that snapshot, and
' UpdateStruct writes the scaled values back. InitializeTable must run before any conversion, or
' Ver3 tables keep the older capacity scale.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports ZalviNo
Imports System.Windows.Forms.ListView
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO.Path
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Imports DBNull = System.DBNull

#Region "Association Classes"

#Region "Vent Parameters"

#End Region

#End Region


#Region "Silo feed grpah & light curve"


Public Class InstCurtainLevel
    Inherits cAC2000Table

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.InstCurtainLevel
        enable_send_to = True
    End Sub
    ''' <summary>
    ''' Declared bounds are inclusive, so the matrix has 20 rows (0 to 19) and 5 columns (0 to 4).
    ''' </summary>
    Private p_Curt(19, 4) As Byte
    ''' <summary>
    ''' Indexes the matrix directly; an index outside 0..19 or 0..4 raises IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Curt(ByVal x As Short, ByVal y As Short) As System.Byte
        Get
            Return p_Curt(x, y)
        End Get
        Set(ByVal value As System.Byte)
            p_Curt(x, y) = value
        End Set
    End Property
    Public ReadOnly Property TableVersion() As Integer
        Get
            Return Table_Version
        End Get
    End Property

    ''' <summary>
    ''' Returns the conversion buffer array itself, so writes through it change the data CopyData
    ''' reads on transmit.
    ''' </summary>
    Public ReadOnly Property Buff() As Byte()
        Get
            Return conv_buf
        End Get
    End Property
    ''' <summary>
    ''' Only version 2 has a layout; for any other version the buffer is neither read nor written.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 2 Then Call CopyDataVer2(data_direction)
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim k As Integer = 1
        Dim rows As Integer = 19


        ' The buffer is created only once; ReDim with TableSize gives TableSize + 1 bytes, since
        ' the upper bound is inclusive.
        If conv_buf Is Nothing Then
            ReDim conv_buf(TableSize)

        End If
        ' Packs row by row, five bytes per row, so the byte at buffer position 1 + row * 5 +
        ' column holds p_Curt(row, column), for 100 bytes in all.
        For i As Integer = 0 To 19
            Utilities.ElementConverter(conv_buf, p_Curt(i, 0), data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, p_Curt(i, 1), data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, p_Curt(i, 2), data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, p_Curt(i, 3), data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, p_Curt(i, 4), data_direction, k, IsBigEndian)
            rows -= 1
        Next


    End Sub
End Class

Public Class WindChillControl
    Inherits cAC2000Table

    ''' <summary>
    ''' Grid label and format loops use 12 fans; the structures below are sized to match.
    ''' </summary>
    Private Const TOTAL_FANS As Integer = 12
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.WindChill
        enable_send_to = True
        _ShowColumnsHeader = False
        ' Passing 11 to ReDim gives 12 capacity slots (0 to 11), one per fan.
        m_structWindCillControl = New WindChillControl_Struct(11)
        m_structWindCillControlVer2 = New WindChillControl_StructVER2(11)
    End Sub
    Private Structure WindChillControl_Struct
        Public EnableWindChill As Byte
        Public Housedimension As UInt32
        Public FansAirCapacity() As UInt32
        Public WindChillLimit As Single

        Public Sub New(ByVal NumberOfFans)
            ReDim FansAirCapacity(NumberOfFans)
        End Sub

    End Structure
    ''' <summary>
    ''' Same as the older layout, plus RHEffect at the end, used when the table version is Ver2 or
    ''' later.
    ''' </summary>
    Private Structure WindChillControl_StructVER2
        Public EnableWindChill As Byte
        Public Housedimension As UInt32
        Public FansAirCapacity() As UInt32
        Public WindChillLimit As Single
        Public RHEffect As Single
        Public Sub New(ByVal NumberOfFans)
            ReDim FansAirCapacity(NumberOfFans)
        End Sub

    End Structure
    Private m_structWindCillControl As WindChillControl_Struct
    Private m_structWindCillControlVer2 As WindChillControl_StructVER2
    ''' <summary>
    ''' Divisor and multiplier between stored fan capacity and the value shown in the grid.
    ''' </summary>
    Private m_intWindChillFactor As Short = 10000
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' From Ver3 on, the capacity scale drops to 1000, so a stored 50000 shows as 50 instead of
        ' 5.
        If m_enumTableVersion >= DalnoMex.TableVersion.Ver3 Then
            m_intWindChillFactor = 1000
        End If
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim k As Integer = 1
        ' Field order is the wire order: enable byte, house dimension, 12 fan capacities, wind
        ' chill limit, and, for Ver2 and later only, RH effect.
        If Table_Version >= DalnoMex.TableVersion.Ver2 Then
            Utilities.ElementConverter(conv_buf, m_structWindCillControlVer2.EnableWindChill, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structWindCillControlVer2.Housedimension, data_direction, k, IsBigEndian)
            For i As Integer = 0 To m_structWindCillControlVer2.FansAirCapacity.Length - 1
                Utilities.ElementConverter(conv_buf, m_structWindCillControlVer2.FansAirCapacity(i), data_direction, k, IsBigEndian)
            Next
            Utilities.ElementConverter(conv_buf, m_structWindCillControlVer2.WindChillLimit, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structWindCillControlVer2.RHEffect, data_direction, k, IsBigEndian)
        Else
            Utilities.ElementConverter(conv_buf, m_structWindCillControl.EnableWindChill, data_direction, k, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structWindCillControl.Housedimension, data_direction, k, IsBigEndian)
            For i As Integer = 0 To m_structWindCillControl.FansAirCapacity.Length - 1
                Utilities.ElementConverter(conv_buf, m_structWindCillControl.FansAirCapacity(i), data_direction, k, IsBigEndian)
            Next
            Utilities.ElementConverter(conv_buf, m_structWindCillControl.WindChillLimit, data_direction, k, IsBigEndian)
        End If
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds only the row labels, so it is locked.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim k As Integer = 1

        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Row 0 is the enable flag, shown as a No/Yes combo filled from language entries
        ' Ac2_No_Yes0 and Ac2_No_Yes1.
        dg_display.CellPresentation(0, 1) = New System.Windows.Forms.DataGridViewComboBoxCell()
        For i As Integer = 0 To 1
            dg_display.ComboCellList(0, 1) = Language("Ac2_No_Yes" & i)
        Next
        ' increase(k) yields k and then advances it, so with k starting at 1 the house dimension
        ' row 1 gets one decimal, fan rows 2 to 13 get none, and k ends at 14 for the limit row;
        ' RH effect is row 15.
        dg_display.CellFormat(utilities.increase(k), 1) = "{0:0.0}"
        For i As Integer = 1 To TOTAL_FANS
            dg_display.CellFormat(utilities.increase(k), 1) = "{0:0}"
        Next
        dg_display.CellFormat(k, 1) = "{0:0.0}"
        If Table_Version >= DalnoMex.TableVersion.Ver2 Then

            dg_display.CellFormat(k + 1, 1) = "{0:0.00}"
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Rows are enable, house dimension, 12 fans and the limit (15), plus one RH effect row
        ' from Ver2 on.
        m_intTableTotalColumns = 2

        If Table_Version >= DalnoMex.TableVersion.Ver2 Then
            m_intTableTotalRows = 15 + 1
        Else : m_intTableTotalRows = 15
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim k As Integer = 0
        If Table_Version >= DalnoMex.TableVersion.Ver2 Then


            ' Labels fill column 0 first, rows 0 upward; each fan label replaces # with its
            ' 1-based fan number.
            dg_table(Utilities.increase(k), 0) = Language("WindChill_Enable")
            dg_table(Utilities.increase(k), 0) = Language("WindChill_HouseDimention")

            For i As Integer = 0 To 11
                dg_table(Utilities.increase(k), 0) = Language("WindChill_FanCapity").replace("#", i + 1)
            Next
            dg_table(Utilities.increase(k), 0) = Language("WindChill_Limit")
            dg_table(Utilities.increase(k), 0) = Language("WindChill_RHEffect")

            ' k is reset so the values line up with their labels in column 1.
            k = 0
            dg_table(Utilities.increase(k), 1) = Language("Ac2_No_Yes" & m_structWindCillControlVer2.EnableWindChill)
            ' Stored house dimension is scaled by 10000 before unit conversion, so a raw 1234567
            ' enters LengthConvert as 123.4567.
            dg_table(Utilities.increase(k), 1) = LengthConvert(m_structWindCillControlVer2.Housedimension / 10000, DalnoMex.DataDirection.ToView, True)
            For i As Integer = 0 To 11
                ' Each capacity is divided by the current factor, so a raw 25000 shows as 2.5
                ' before Ver3 and as 25 from Ver3 on.
                dg_table(Utilities.increase(k), 1) = CapacityToView(m_structWindCillControlVer2.FansAirCapacity(i) / m_intWindChillFactor)
            Next
            dg_table(Utilities.increase(k), 1) = DiffToView(m_structWindCillControlVer2.WindChillLimit)
            dg_table(Utilities.increase(k), 1) = ACDiffToView(m_structWindCillControlVer2.RHEffect)
        Else
            dg_table(Utilities.increase(k), 0) = Language("WindChill_Enable")
            dg_table(Utilities.increase(k), 0) = Language("WindChill_HouseDimention")

            For i As Integer = 0 To 11
                dg_table(Utilities.increase(k), 0) = Language("WindChill_FanCapity").replace("#", i + 1)
            Next
            dg_table(Utilities.increase(k), 0) = Language("WindChill_Limit")
            k = 0
            dg_table(Utilities.increase(k), 1) = Language("Ac2_No_Yes" & m_structWindCillControl.EnableWindChill)
            dg_table(Utilities.increase(k), 1) = LengthConvert(m_structWindCillControl.Housedimension / 10000, DalnoMex.DataDirection.ToView, True)
            For i As Integer = 0 To 11
                dg_table(Utilities.increase(k), 1) = CapacityToView(m_structWindCillControl.FansAirCapacity(i) / m_intWindChillFactor)
            Next
            dg_table(Utilities.increase(k), 1) = DiffToView(m_structWindCillControl.WindChillLimit)
        End If



        ' Snapshots the freshly filled grid into help_array so ValueValidation can restore a
        ' rejected entry.
        Call UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim k As Integer = 0
        If Table_Version >= DalnoMex.TableVersion.Ver2 Then

            ' The enable flag is read from the display side (the combo cell), not from the table
            ' text.
            m_structWindCillControlVer2.EnableWindChill = dg_display(utilities.increase(k), 1)
            ' Reverses the display scaling: the entered length is multiplied by 10000 before
            ' conversion to transmit units.
            m_structWindCillControlVer2.Housedimension = LengthConvert(Val(dg_table(Utilities.increase(k), 1)) * 10000, DalnoMex.DataDirection.ToTransmit, True)


            For i As Integer = 0 To 11
                m_structWindCillControlVer2.FansAirCapacity(i) = CapacityToTransmit(Val(dg_table(utilities.increase(k), 1)) * m_intWindChillFactor)
            Next
            m_structWindCillControlVer2.WindChillLimit = DiffToTransmit(Val(dg_table(utilities.increase(k), 1)))
            ' No increase here: after the limit row, k already sits at 15, the RH effect row.
            m_structWindCillControlVer2.RHEffect = DiffToTransmit(dg_table(k, 1))
        Else
            m_structWindCillControl.EnableWindChill = dg_display(utilities.increase(k), 1)
            m_structWindCillControl.Housedimension = LengthConvert(Val(dg_table(Utilities.increase(k), 1)) * 10000, DalnoMex.DataDirection.ToTransmit, True)


            For i As Integer = 0 To 11
                m_structWindCillControl.FansAirCapacity(i) = CapacityToTransmit(Val(dg_table(utilities.increase(k), 1)) * m_intWindChillFactor)
            Next
            ' k is 14 here, the limit row, since the older layout has no row after it.
            m_structWindCillControl.WindChillLimit = DiffToTransmit(dg_table(k, 1))

        End If
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Rows run 0 to 15, so only the enable combo row is skipped.
        If row_num = 0 Then 'we dont need to check names
            Exit Sub
        End If
        ' Rows with no case below keep 0 for both bounds, so any nonzero value there fails the
        ' range check.
        Dim min As Object = 0
        Dim max As Object = 0
        ' The edited cell is read in transmit form so it can be compared against the
        ' transmit-range bounds below.
        Dim value As Object = dg_table(row_num, col_num, DalnoMex.DataDirection.ToTransmit)
        ' Negative or non-numeric entries are silently replaced by the last accepted value in
        ' help_array.
        If CheckMinus(value) = False Or Not IsNumeric(value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If Table_Version >= DalnoMex.TableVersion.Ver2 Then


            ' Bounds depend on the row: house dimension 0 to 900, fan capacity up to
            ' CapacityToView(999000), limit 0 to 20 in temperature view units, RH effect 0 to 2.
            Select Case row_num
                Case 1
                    min = Format(0, "0.0")
                    max = Format(900, "0.0")
                Case 2 To 13
                    min = CapacityToView(0)
                    max = CapacityToView(999000)
                Case 14
                    min = ACTempToView(0, True)
                    max = ACTempToView(20, True)
                Case 15
                    min = ACDiffToView(0)
                    max = ACDiffToView(2)
            End Select
        Else
            Select Case row_num
                Case 1
                    min = Format(0, "0.0")
                    max = Format(900, "0.0")
                Case 2 To 13
                    min = CapacityToView(0)
                    ' Before Ver2 the fan capacity limit is CapacityToView(99999), lower than the
                    ' Ver2 bound.
                    max = CapacityToView(99999)
                Case 14
                    min = ACTempToView(0, True)
                    max = ACTempToView(20, True)
            End Select
        End If
        ' An out-of-range entry shows the allowed bounds in a message and reverts the cell.
        If Not CheckMinMaxValue(value, min, max) Then
            Call ShowMinMaxMsg(Language("Ac2_Msg0"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Only values that pass every check become the new fallback for later edits of this cell.
        help_array(row_num, col_num) = value
    End Sub
End Class
Public Class Curve
    Inherits cAC2000Table

    ''' <summary>
    ''' Inclusive upper bound gives 16 points, one per entry in m_strListDays.
    ''' </summary>
    Protected _Curve(15) As Single

    ''' <summary>
    ''' Sixteen day labels: day 1, then every 7 days from 7 to 105.
    ''' </summary>
    Protected m_strListDays As List(Of String) = New List(Of String) From {"1", "7", "14", "21", "28", "35", "42", "49", "56", "63", "70", "77", "84", "91", "98", "105"}

    Default Public Property m(ByVal index As Integer) As Single
        Get
            Return _Curve(index)
        End Get
        Set(ByVal value As Single)
            _Curve(index) = value
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only version 1 has a layout; for any other version the buffer is neither read nor
        ' written.
        If Table_Version = 1 Then Call CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim k As Integer = 1

        Dim value As Short

        If conv_buf Is Nothing Then
            ' Allocated once, with m_intTotalTableDataSize + 1 bytes since the ReDim bound is
            ' inclusive.
            ReDim conv_buf(m_intTotalTableDataSize)

        End If
        ' Each point takes one Short in the buffer, starting at position 1.
        For i As Integer = 0 To _Curve.Length - 1
            If data_direction = DalnoMex.DataDirection.ToTransmit Then
                ' Assigning the Single to a Short rounds to the nearest whole number (ties to
                ' even) and throws OverflowException outside -32768..32767.
                value = _Curve(i)
            End If
            Utilities.ElementConverter(conv_buf, value, data_direction, k, IsBigEndian)
            If data_direction = DalnoMex.DataDirection.ToView Then
                ' Received values are divided by 1000, so a raw 1500 becomes 1.5.
                _Curve(i) = value / 1000
            End If
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function
    Public Overrides Sub SetRowsAndColsNum()
      
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
      
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
      
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim value As Object = dg_table(row_num, col_num, DalnoMex.DataDirection.ToTransmit)
        ' Any exception while checking the value also reverts the cell to the last accepted value.
        Try
            If CheckMinus(value) = False Or Not IsNumeric(value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End Try

        Select Case col_num
            ' Columns 1 and 2 accept 0 to 32.766; any other column keeps 0 for both bounds.
            Case 1 To 2

                min = 0.0
                max = 32.766
        End Select
        If Not CheckMinMaxValue(value, min, max) Then
            ShowMinMaxMsg(Language("Ac2_Msg0"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = value
    End Sub
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' Sends conv_buf with this table's command ID, version and total data size at the given
        ' offset; CopyData must fill the buffer first.
        Return MyBase.TransmitData(conv_buf, Primery, m_intTableCommandID, Table_Version, m_intTotalTableDataSize, offset, 2)
    End Function
 
End Class
Public Class CurveMale
    Inherits Curve

    Sub New()
        MyBase.New()
        ' Shares the Curve layout and only changes the command ID, so male data goes through the
        ' same conversion and validation.
        m_intTableCommandID = Tablesi.CurveMale
        m_strTableName = "Male Female Curve"
    End Sub
End Class

Public Class CurveFemale
    Inherits Curve

    Sub New()
        MyBase.New()
        ' Same as CurveMale apart from the command ID; both use the same table name.
        m_intTableCommandID = Tablesi.CurveFemale
        m_strTableName = "Male Female Curve"
    End Sub
End Class
#End Region
