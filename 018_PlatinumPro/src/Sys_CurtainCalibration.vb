' Holds the curtain calibration settings record (command ID 249) and moves it between a device
' byte buffer, a two-column grid of labels and values, and public properties. InitializeTable must
' run first: it picks a Ver1 or Ver2 holder object from Table_Version and sets the record size,
' and every other member reaches the fields through that holder. CopyData packs or unpacks the
' fields in record order. ConvertDataFromStructureToDataTable fills the grid in a different row
' order, and UpdateStruct reads the edited rows back into the holder. Position accuracy exists
' only from version 2 and, in the grid, appears only outside wall vent mode.
Imports System.Windows.Forms
Imports DalnoMex

Public Class Sys_CurtainCalibration
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Declared As Object so it can hold either the Ver1 or the Ver2 class, with members resolved
    ''' late-bound, so a field missing from the held class fails only at run time; it stays Nothing
    ''' until InitializeTable runs.
    ''' </summary>
    Private Sys_structCurtainCalibration As Object
    Public Sub New()
        MyBase.New
        m_intTableCommandID = 249
        Me._ShowColumnsHeader = False
        enable_send_to = True ' allows to use SendTo commmand

    End Sub

    ''' <summary>
    ''' These field types make up the version 1 record of 11 bytes: a 4-byte Single, two 2-byte
    ''' Shorts and three Bytes, 4 + 4 + 3.
    ''' </summary>
    Class Sys_CurtainCalibration_Struct_Ver1
        Public CloseBelowOutTemp As Single
        Public FromTime As Short
        Public ToTime As Short
        Public CurtainStep As Byte
        Public PowerUpCalib As Byte
        Public Prox2Edge As Byte

    End Class

    ''' <summary>
    ''' Adds one Byte to the Ver1 fields, giving the 12-byte record used by versions 2 and 3.
    ''' </summary>
    Class Sys_CurtainCalibration_Struct_Ver2
        Inherits Sys_CurtainCalibration_Struct_Ver1
        Public PositionAccuracy As Byte

    End Class

    ''' <summary>
    ''' The total temperature value that below that the curtain will close
    ''' </summary>
    Public Property Close_Below_Out_Temp As Single
        Get
            Return (Sys_structCurtainCalibration.CloseBelowOutTemp)
        End Get
        Set(value As Single)

            Sys_structCurtainCalibration.CloseBelowOutTemp = value

        End Set
    End Property
    ''' <summary>
    ''' The time from which the forced curtain closing is valid
    ''' </summary>
    Public Property From_Time As Short
        Get
            Return (Sys_structCurtainCalibration.FromTime)
        End Get
        Set(value As Short)

            Sys_structCurtainCalibration.FromTime = value

        End Set
    End Property
    ''' <summary>
    ''' The time to which the forced curtain closing is valid
    ''' </summary>
    Public Property To_Time As Short
        Get
            Return (Sys_structCurtainCalibration.ToTime)
        End Get
        Set(value As Short)

            Sys_structCurtainCalibration.ToTime = value

        End Set
    End Property
    ''' <summary>
    ''' The quantity of step during closing curtain calibration
    ''' </summary>
    Public Property Curtain_Step As Byte
        Get
            Return (Sys_structCurtainCalibration.CurtainStep)
        End Get
        Set(value As Byte)

            Sys_structCurtainCalibration.CurtainStep = value

        End Set
    End Property
    ''' <summary>
    ''' YES if curtain calibration when power up
    ''' </summary>
    Public Property Power_Up_Calib As Byte
        Get
            Return (Sys_structCurtainCalibration.PowerUpCalib)
        End Get
        Set(value As Byte)

            Sys_structCurtainCalibration.PowerUpCalib = value

        End Set
    End Property
    ''' <summary>
    ''' The packs quantity from close proximity to full close.
    ''' </summary>
    Public Property Prox2_Edge As Byte
        Get
            Return (Sys_structCurtainCalibration.Prox2Edge)
        End Get
        Set(value As Byte)

            Sys_structCurtainCalibration.Prox2Edge = value

        End Set
    End Property
    ''' <summary>
    ''' The tolerance of error in the pack number in curtain position, when the curtain position is balanced.
    ''' </summary>
    Public Property Position_Accuracy As Byte
        Get
            ' Only the Ver2 holder has this field, so this property works only when Table_Version
            ' is 2 or 3.
            Return Sys_structCurtainCalibration.PositionAccuracy
        End Get
        Set(value As Byte)
            Sys_structCurtainCalibration.PositionAccuracy = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Version 3 reuses the Ver2 layout with no new fields; for any other version no holder is
        ' created here.
        If (Me.Table_Version = 1) Then
            Sys_structCurtainCalibration = New Sys_CurtainCalibration_Struct_Ver1

        End If
        If (Me.Table_Version = 2) Then
            Sys_structCurtainCalibration = New Sys_CurtainCalibration_Struct_Ver2

        End If
        If (Me.Table_Version = 3) Then
            Sys_structCurtainCalibration = New Sys_CurtainCalibration_Struct_Ver2

        End If

        ' Record sizes match the holder layouts: 11 bytes for Ver1, 12 for Ver2.
        If (Me.Table_Version = 1) Then
            m_intRecordSize = 11

        End If
        If (Me.Table_Version = 2) Then
            m_intRecordSize = 12

        End If
        If (Me.Table_Version = 3) Then
            m_intRecordSize = 12

        End If

        ' The table is a single record, so the total data size equals one record.
        Me.m_intTotalTableDataSize = m_intRecordSize

    End Sub
    ''' <summary>
    ''' Fields are converted one after another through conv_buf with the shared elem_num counter, so
    ''' this order fixes the byte layout and must match the device record; it differs from the grid
    ''' row order.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim elem_num As Integer = 1

        Try

            ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.CloseBelowOutTemp, data_direction, elem_num)
            ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.FromTime, data_direction, elem_num)
            ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.ToTime, data_direction, elem_num)
            ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.CurtainStep, data_direction, elem_num)
            ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.PowerUpCalib, data_direction, elem_num)
            ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.Prox2Edge, data_direction, elem_num)

            ' The extra byte exists only in the 12-byte record of version 2 and later.
            If (Me.Table_Version >= 2) Then
                ElementConverterA(conv_buf,
                Sys_structCurtainCalibration.PositionAccuracy, data_direction, elem_num)

            End If
        Catch ex As Exception
            ' Any conversion failure is rethrown as a new exception naming this table.
            Throw New Exception("In Sys Curtain Calibration CopyData")

        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 3, power-up calibration, becomes a yes/no combo; the two assignments supply items 0
        ' and 1, matching the PP_Yes_No0/PP_Yes_No1 keys built from the stored byte.
        dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(3, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(3, 1) = Language("PP_Yes_No1")

        ' Rows 2 and 4 show whole numbers; row 5, the temperature, shows one decimal.
        dg_display.CellFormat(2, 1) = "{0:0}"
        dg_display.CellFormat(4, 1) = "{0:0}"
        dg_display.CellFormat(5, 1) = "{0:0.0}"

        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If (Me.Table_Version = 1) Then
            m_intTableTotalRows = 6

        End If
        ' Row 6, position accuracy, is shown only for version 2 or later outside wall vent mode;
        ' version 3 in wall mode, for example, gets 6 rows. The Else branch also covers version 1,
        ' so it ends with 6 rows.
        If (Me.Table_Version >= 2 And Me.VentMode <> DalnoMex.VentMode.wall) Then
            m_intTableTotalRows = 7

        Else
            m_intTableTotalRows = 6

        End If
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' Column 0 holds labels looked up by key, in display order: times, step, power-up,
        ' proximity, temperature, then accuracy.
        dg_table(0, 0) = Language("Sys_structCurtainCalibration.FromTime")
        dg_table(1, 0) = Language("Sys_structCurtainCalibration.ToTime")
        dg_table(2, 0) = Language("Sys_structCurtainCalibration.CurtainStep")
        dg_table(3, 0) = Language("Sys_structCurtainCalibration.PowerUpCalib")
        dg_table(4, 0) = Language("Sys_structCurtainCalibration.Prox2Edge")
        dg_table(5, 0) = Language("Sys_structCurtainCalibration.CloseBelowOutTemp")
        If (Me.Table_Version >= 2 And Me.VentMode <> DalnoMex.VentMode.wall) Then
            dg_table(6, 0) = Language("Sys_structCurtainCalibration.PositionAccuracy")

        End If

        ' Times are stored as numbers and shown through FromNumToTime; UpdateStruct reverses this
        ' with FromTimeToNum.
        dg_table(0, 1) = FromNumToTime(Sys_structCurtainCalibration.FromTime)
        dg_table(1, 1) = FromNumToTime(Sys_structCurtainCalibration.ToTime)

        dg_table(2, 1) = Sys_structCurtainCalibration.CurtainStep

        ' The stored byte picks the language key, e.g. 1 gives "PP_Yes_No1", the second combo
        ' item.
        dg_table.AddData(Language("PP_Yes_No" & Sys_structCurtainCalibration.PowerUpCalib), 3, 1)

        dg_table(4, 1) = Sys_structCurtainCalibration.Prox2Edge
        ' Converted from the transmitted temperature to the view unit; UpdateStruct applies
        ' TempToTransmit on the way back.
        dg_table(5, 1) = TempToView(Sys_structCurtainCalibration.CloseBelowOutTemp, True)
        If (Me.Table_Version >= 2 And Me.VentMode <> DalnoMex.VentMode.wall) Then
            dg_table(6, 1) = Sys_structCurtainCalibration.PositionAccuracy

        End If

        ' Refreshes help_array from the filled table, keeping the last accepted values for
        ' validation.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Times and the yes/no value are read from the display grid; the other rows come from the
        ' data table.
        Sys_structCurtainCalibration.FromTime = FromTimeToNum(CStr(dg_display(0, 1)))
        Sys_structCurtainCalibration.ToTime = FromTimeToNum(CStr(dg_display(1, 1)))
        Sys_structCurtainCalibration.CurtainStep = dg_table(2, 1)
        ' Converted with CByte into the byte value stored for the device.
        Sys_structCurtainCalibration.PowerUpCalib = CByte(dg_display(3, 1))
        Sys_structCurtainCalibration.Prox2Edge = dg_table(4, 1)
        Sys_structCurtainCalibration.CloseBelowOutTemp = TempToTransmit(CSng(dg_table(5, 1)))

        ' Same condition as the row count; when the row is hidden, PositionAccuracy keeps the
        ' value it already held.
        If (Me.Table_Version >= 2 And Me.VentMode <> DalnoMex.VentMode.wall) Then
            Sys_structCurtainCalibration.PositionAccuracy = dg_table(6, 1)

        End If

    End Sub

End Class
