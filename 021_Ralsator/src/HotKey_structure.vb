''' <summary>
''' HotKeyFlag is a table whose only data is one flag byte, and UpdateStruct always sets that byte
''' to 1. ReadData just reallocates the conversion buffer, and CopyData moves the flag between that
''' buffer and the field in the requested direction. The grid and display overrides do nothing. The
''' three structures describe hot-key settings in successive layouts, where Ver5 adds four bytes
''' after Curtain and Ver6 makes Silo_Weight signed.
''' </summary>
Public Class HotKeyFlag
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' The flag is exchanged with conv_buf only when Table_Version is 1.
    ''' </summary>
    Friend flag As Byte

    Sub New()
        m_intTableCommandID = 120
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean
        ' ReDim takes an upper bound, so the buffer gets m_intTotalTableDataSize plus one zeroed
        ' elements; any earlier contents are discarded and True is always returned.
        ReDim conv_buf(m_intTotalTableDataSize)
        Return True
    End Function

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Starting at 1 places the flag at conv_buf(1); element 0 is not touched by this method.
        Dim index As Integer = 1
        ' For any other Table_Version nothing is copied in either direction, so the flag and
        ' buffer keep their values.
        If Table_Version = 1 Then
            DalnoMex.Utilities.ElementConverterA(conv_buf, flag, data_direction, index)
        End If
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable,
                                      ByRef dg_display As DalnoMex.datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)
        ' The grid arguments are ignored and AbortTransmit is left as the caller passed it; each
        ' call marks the flag as 1.
        flag = 1
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer,
                                         ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class

''' <summary>
''' VBFixedArray gives upper bounds, so Silo_Status has 2 entries, Curtain 7 by 2, Brood_Temp and
''' MinVent 4 each, and the Bird arrays 2 or 3. The attribute does not allocate, so the arrays stay
''' Nothing until Initialize runs.
''' </summary>
Friend Structure HotKeys_Struct
    Public Pre_Min_Level As Byte
    Public Pre_Max_Level As Byte
    <VBFixedArray(1)> Public Silo_Status() As Byte ' 0 - not defined, 1 - closed valve and on, 2- closed valve and off, 3 open valve and on, 4 open valve and off
    <VBFixedArray(6, 1)> Public Curtain(,) As Byte 'Head in pre_heat mode, Tail in pre_heat mode 
    Public Low_Alarm As Short
    Public High_Alarm As Short
    Public Pre_Heat_Temp As Short
    Public Pre_Tunnel_Temp As Short
    ''' <summary>
    ''' Both names on this line share the Short type.
    ''' </summary>
    Public Std_Tunnel_Temp_On, Std_Tunnel_Temp_Off As Short
    Public Std_natural_Temp_On, Std_natural_Temp_Off As Short
    Public Std_Target_Humidity As Short
    <VBFixedArray(3)> Public Brood_Temp() As Short
    <VBFixedArray(3)> Public MinVent() As Short ' PWM in %
    <VBFixedArray(1)> Public Bird_Ref() As UShort
    <VBFixedArray(2)> Public Bird_Average() As UShort
    <VBFixedArray(2)> Public Bird_Last() As UShort
    <VBFixedArray(2)> Public Bird_Count() As UShort
    <VBFixedArray(1)> Public Silo_A2D() As UShort
    <VBFixedArray(1)> Public Silo_Zero() As UShort
    <VBFixedArray(1)> Public Silo_Weight() As UShort

    ''' <summary>
    ''' The ReDim bounds must match the VBFixedArray attributes above; if one changes without the
    ''' other, the allocated size and the declared fixed size disagree.
    ''' </summary>
    Public Sub Initialize()
        ReDim Silo_Status(1)
        ReDim Curtain(6, 1)
        ReDim Brood_Temp(3)
        ReDim MinVent(3)
        ReDim Bird_Ref(1)
        ReDim Bird_Average(2)
        ReDim Bird_Last(2)
        ReDim Bird_Count(2)
        ReDim Silo_A2D(1)
        ReDim Silo_Zero(1)
        ReDim Silo_Weight(1)
    End Sub
End Structure
''' <summary>
''' Same as HotKeys_Struct except for four extra Byte fields after Curtain, which move every later
''' field four bytes further in sequential layout.
''' </summary>
Friend Structure HotKeys_StructVer5
    Public Pre_Min_Level As Byte
    Public Pre_Max_Level As Byte
    <VBFixedArray(1)> Public Silo_Status() As Byte ' 0 - not defined, 1 - closed valve and on, 2- closed valve and off, 3 open valve and on, 4 open valve and off
    <VBFixedArray(6, 1)> Public Curtain(,) As Byte 'Head in pre_heat mode, Tail in pre_heat mode 
    Public Allow_Weight, Weight_Day, Weight_Cycle_Size, Dummy As Byte
    Public Low_Alarm As Short
    Public High_Alarm As Short
    Public Pre_Heat_Temp As Short
    Public Pre_Tunnel_Temp As Short
    Public Std_Tunnel_Temp_On, Std_Tunnel_Temp_Off As Short
    Public Std_natural_Temp_On, Std_natural_Temp_Off As Short
    Public Std_Target_Humidity As Short
    <VBFixedArray(3)> Public Brood_Temp() As Short
    <VBFixedArray(3)> Public MinVent() As Short ' PWM in %
    <VBFixedArray(1)> Public Bird_Ref() As UShort
    <VBFixedArray(2)> Public Bird_Average() As UShort
    <VBFixedArray(2)> Public Bird_Last() As UShort
    <VBFixedArray(2)> Public Bird_Count() As UShort
    <VBFixedArray(1)> Public Silo_A2D() As UShort
    <VBFixedArray(1)> Public Silo_Zero() As UShort
    <VBFixedArray(1)> Public Silo_Weight() As UShort

    Public Sub Initialize()
        ReDim Silo_Status(1)
        ReDim Curtain(6, 1)
        ReDim Brood_Temp(3)
        ReDim MinVent(3)
        ReDim Bird_Ref(1)
        ReDim Bird_Average(2)
        ReDim Bird_Last(2)
        ReDim Bird_Count(2)
        ReDim Silo_A2D(1)
        ReDim Silo_Zero(1)
        ReDim Silo_Weight(1)
    End Sub
End Structure
''' <summary>
''' Same as HotKeys_StructVer5 except that Silo_Weight is signed.
''' </summary>
Friend Structure HotKeys_StructVer6
    Public Pre_Min_Level As Byte
    Public Pre_Max_Level As Byte
    <VBFixedArray(1)> Public Silo_Status() As Byte ' 0 - not defined, 1 - closed valve and on, 2- closed valve and off, 3 open valve and on, 4 open valve and off
    <VBFixedArray(6, 1)> Public Curtain(,) As Byte 'Head in pre_heat mode, Tail in pre_heat mode 
    Public Allow_Weight, Weight_Day, Weight_Cycle_Size, Dummy As Byte
    Public Low_Alarm As Short
    Public High_Alarm As Short
    Public Pre_Heat_Temp As Short
    Public Pre_Tunnel_Temp As Short
    Public Std_Tunnel_Temp_On, Std_Tunnel_Temp_Off As Short
    Public Std_natural_Temp_On, Std_natural_Temp_Off As Short
    Public Std_Target_Humidity As Short
    <VBFixedArray(3)> Public Brood_Temp() As Short
    <VBFixedArray(3)> Public MinVent() As Short ' PWM in %
    <VBFixedArray(1)> Public Bird_Ref() As UShort
    <VBFixedArray(2)> Public Bird_Average() As UShort
    <VBFixedArray(2)> Public Bird_Last() As UShort
    <VBFixedArray(2)> Public Bird_Count() As UShort
    <VBFixedArray(1)> Public Silo_A2D() As UShort
    <VBFixedArray(1)> Public Silo_Zero() As UShort
    ''' <summary>
    ''' As Short, a stored weight above 32767 reads back as a negative number, e.g. 40000 becomes
    ''' -25536.
    ''' </summary>
    <VBFixedArray(1)> Public Silo_Weight() As Short

    Public Sub Initialize()
        ReDim Silo_Status(1)
        ReDim Curtain(6, 1)
        ReDim Brood_Temp(3)
        ReDim MinVent(3)
        ReDim Bird_Ref(1)
        ReDim Bird_Average(2)
        ReDim Bird_Last(2)
        ReDim Bird_Count(2)
        ReDim Silo_A2D(1)
        ReDim Silo_Zero(1)
        ReDim Silo_Weight(1)
    End Sub
End Structure
