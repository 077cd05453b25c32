' Moves a controller's hot-keys table between the raw conversion buffer conv_buf and one of two
' struct layouts, picked by Table_Version 4 or 5. InitializeTable must run first: it finds the
' related MainScreen, Setup and HotKeyFlag objects and initializes the struct for the active
' version. ReadData may first send a hot-key flag, then lets the base class read the table.
' CopyData walks the chosen struct field by field against conv_buf in either direction. The
' read-only properties make the same version check, so they hold data only after a read has been
' copied into the struct.
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Table wrapper for the hot-keys command. Each getter picks a struct by Table_Version: the version
''' 4 struct when it is 4, the version 5 struct when it is 5. For any other version the getters
''' return 0, whether by an explicit Return 0 or, where the getter has no final Return, by the
''' default value VB gives the return type.
''' </summary>
Public Class HotKeys
    Inherits SolnoLio.cPlatinumTable
#Region "Declarations"
    ''' <summary>
    ''' Layout used when Table_Version is 4. Only InitializeTable and CopyDataVer4 fill it, and
    ''' every getter reads it only under the version 4 check.
    ''' </summary>
    Private _HotKeys_Struct As HotKeys_Struct
    ''' <summary>
    ''' Layout used when Table_Version is 5. It is the version 4 layout with the weight fields and a
    ''' filler placed after the curtains. Only InitializeTable and CopyDataVer5 fill it.
    ''' </summary>
    Private _HotKeys_StructVer5 As HotKeys_StructVer5
    ''' <summary>
    ''' Set only when InitializeTable finds a related object whose type name is HotKeyFlag. On
    ''' platinum 3.01 and up that entry is removed first, so this field stays Nothing, and ReadData
    ''' touches it only when that flag is False.
    ''' </summary>
    Protected _HotKeyFlag As HotKeyFlag
    Protected _MainScreen As MainScreen
    Protected _Setup As Setup
    ''' <summary>
    ''' Position of the HotKeyFlag entry in _RelatedObjects, recorded when InitializeTable assigns
    ''' _HotKeyFlag. It is valid only for the list as it stood after RemoveUnUsedRelatedTables.
    ''' </summary>
    Protected _HotKeyFlagIndex As Integer

#End Region ' Declarations
#Region "Properties"
    ''' <summary>
    ''' Exists only in the version 5 layout, so callers get 0 on version 4 rather than an error and
    ''' cannot tell that case apart from a real stored 0.
    ''' </summary>
    Public ReadOnly Property Allow_Weight As Byte
        Get
            If Table_Version = 5 Then
                Return _HotKeys_StructVer5.Allow_Weight
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Same version 5 gate as Allow_Weight; any other version yields 0.
    ''' </summary>
    Public ReadOnly Property Weight_Day As Byte
        Get
            If Table_Version = 5 Then
                Return _HotKeys_StructVer5.Weight_Day
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Same version 5 gate; 0 on any other version.
    ''' </summary>
    Public ReadOnly Property Weight_Cycle_Size As Byte
        Get
            If Table_Version = 5 Then
                Return _HotKeys_StructVer5.Weight_Cycle_Size
            End If
            Return 0
        End Get
    End Property
#End Region ' Properties

#Region "Constructor"
    ''' <summary>
    ''' Fixes the base class's command ID for this table at construction, before InitializeTable or
    ''' any read can use it.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 119
    End Sub
#End Region ' Constructor

#Region "Public Methods"

    ''' <summary>
    ''' Must run before ReadData, CopyData or any getter, because it sets the related-table fields
    ''' and initializes the struct that the other members read.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base call comes first because the loop below reads _RelatedObjects, which this class
        ' never fills itself.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Newer controllers need no hot-key flag handshake, so its table is dropped from the
        ' related list before the scan. That leaves _HotKeyFlag Nothing, which matches ReadData
        ' skipping the flag on those versions.
        If m_boolPlatinumVersion301AndUp Then
            RemoveUnUsedRelatedTables({"HotKeyFlag"})
        End If

        For i As Integer = 0 To _RelatedObjects.Count - 1
            ' Matches on the exact runtime type name, so an object of a derived type with another
            ' name is ignored. If two objects share a name, the later one wins.
            Select Case _RelatedObjects(i).GetType.Name
                Case "MainScreen"
                    _MainScreen = _RelatedObjects(i)
                Case "Setup"
                    _Setup = _RelatedObjects(i)
                Case "HotKeyFlag"
                    _HotKeyFlag = _RelatedObjects(i)
                    ' Saved together with the reference so the flag entry's place in the list
                    ' stays known after the scan.
                    _HotKeyFlagIndex = i
            End Select
        Next i

        ' Only the struct for the active version is initialized. The other one keeps its default
        ' state, and for a version other than 4 or 5 neither struct is touched.
        If Table_Version = 4 Then
            _HotKeys_Struct.Initialize()
        ElseIf Table_Version = 5 Then
            _HotKeys_StructVer5.Initialize()
        End If
    End Sub

    ''' <summary>
    ''' Returns only the outcome of the base read. A failed flag transmit is logged but neither
    ''' stops the read nor changes the result.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UInt16) As Boolean
        If m_boolPlatinumVersion301AndUp = False Then
            ' Old-protocol path: the flag object is set to 1 and written out before the table
            ' itself is requested. _HotKeyFlag must be set here, or this line throws.
            _HotKeyFlag.flag = 1
            ' Prepare Flag
            _HotKeyFlag.ReadData(Primary, offset)
            ' Serializes the flag struct into its own buffer so that TransmitData sends the value
            ' just set rather than stale bytes.
            _HotKeyFlag.CopyData(DataDirection.FromStructureToBuffer)
            ' The transmit failure is only written to the error file; control falls through to the
            ' table read either way.
            If _HotKeyFlag.TransmitData(Primary) = False Then
                WriteErrorToFile("2.23HotKey", "", m_intControllerID, 0, "Failed to transmit hot key flag", 0, 0)
            End If
        End If

        'use Mybase function  to read table
        If MyBase.ReadData(Primary, offset) = True Then
            ' The base read succeeded. The struct is filled only when CopyData is later called
            ' with the buffer-to-struct direction.
            Return True
        Else
            ' Logs the failed read with the controller ID before reporting False to the caller.
            WriteErrorToFile("2.23HotKey", "", m_intControllerID, 0, "Failed to read the hot key", 0, 0)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Routes to the converter for the active layout. For a version other than 4 or 5 it does
    ''' nothing, so both conv_buf and the structs stay as they were.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        ElseIf Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Every call shares the same index, so the order of these calls is the byte layout of the
    ''' version 4 table. Moving, adding or removing a line shifts every field after it. The same
    ''' sequence works in both directions and is chosen by data_direction.
    ''' </summary>
    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)
        ' Starting at 1 rather than 0 puts the first field just past the header bytes at the start
        ' of conv_buf.
        Dim index As Integer = 1 'skip two first bytes which are size and command

        ' A fixed-size field is converted, and the index moves on by its size, so the next call
        ' starts where this one ended.
        ElementConverterA(conv_buf, _HotKeys_Struct.Pre_Min_Level, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Pre_Max_Level, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_Status(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_Status(1), data_direction, index)
        ' The curtain values go in row-major order, (0,0),(0,1),(1,0) and so on up to (6,1): 14
        ' entries, which is 7 rows of 2.
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(0, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(0, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(1, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(1, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(2, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(2, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(3, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(3, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(4, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(4, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(5, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(5, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(6, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Curtain(6, 1), data_direction, index)
        ' In version 4 the alarm fields follow the last curtain entry directly. Version 5 puts
        ' four weight fields here instead, which is the one layout difference between the two
        ' methods.
        ElementConverterA(conv_buf, _HotKeys_Struct.Low_Alarm, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.High_Alarm, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Pre_Heat_Temp, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Pre_Tunnel_Temp, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Std_Tunnel_Temp_On, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Std_Tunnel_Temp_Off, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Std_natural_Temp_On, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Std_natural_Temp_Off, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Std_Target_Humidity, data_direction, index)
        ' The four brood temperatures, indices 0 to 3, are stored one after another. MinVent below
        ' uses the same 0 to 3 run.
        ElementConverterA(conv_buf, _HotKeys_Struct.Brood_Temp(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Brood_Temp(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Brood_Temp(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Brood_Temp(3), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.MinVent(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.MinVent(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.MinVent(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.MinVent(3), data_direction, index)
        ' Bird_Ref holds two entries, while Bird_Average, Bird_Last and Bird_Count hold three
        ' each, in that order. These counts must match the struct arrays or an index goes out of
        ' range.
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Ref(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Ref(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Average(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Average(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Average(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Last(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Last(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Last(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Count(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Count(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Bird_Count(2), data_direction, index)

        ' The trailing silo block goes as three pairs, A2D, Zero and Weight, each for indices 0
        ' and 1. This is the last data in the buffer.
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_A2D(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_A2D(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_Zero(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_Zero(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_Weight(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_Struct.Silo_Weight(1), data_direction, index)

    End Sub

    ''' <summary>
    ''' Mirrors CopyDataVer4 field for field, except for the block inserted after the curtains.
    ''' Every field from Low_Alarm on therefore sits further into conv_buf than in version 4, so the
    ''' two converters cannot share offsets.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        ' Same starting position as the version 4 layout, so the fields before the insertion line
        ' up in both versions.
        Dim index As Integer = 1 'skip two first bytes which are size and command

        ElementConverterA(conv_buf, _HotKeys_StructVer5.Pre_Min_Level, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Pre_Max_Level, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_Status(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_Status(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(0, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(0, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(1, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(1, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(2, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(2, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(3, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(3, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(4, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(4, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(5, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(5, 1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(6, 0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Curtain(6, 1), data_direction, index)
        ' The version 5 block starts here. Allow_Weight, Weight_Day and Weight_Cycle_Size are the
        ' only fields exposed by the version-gated properties at the top of the class.
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Allow_Weight, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Weight_Day, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Weight_Cycle_Size, data_direction, index)
        ' This filler carries no exposed value but must stay, because it holds the place of the
        ' following fields. Dropping it would shift Low_Alarm and everything after it.
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Dummy, data_direction, index)
        ' From here on the order is the same as in version 4, only offset by the inserted block.
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Low_Alarm, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.High_Alarm, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Pre_Heat_Temp, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Pre_Tunnel_Temp, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Std_Tunnel_Temp_On, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Std_Tunnel_Temp_Off, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Std_natural_Temp_On, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Std_natural_Temp_Off, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Std_Target_Humidity, data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Brood_Temp(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Brood_Temp(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Brood_Temp(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Brood_Temp(3), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.MinVent(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.MinVent(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.MinVent(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.MinVent(3), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Ref(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Ref(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Average(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Average(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Average(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Last(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Last(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Last(2), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Count(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Count(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Bird_Count(2), data_direction, index)

        ' Same closing silo pairs as version 4, so callers read SiloA2D, SiloZero and SiloWeight
        ' the same way for both versions.
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_A2D(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_A2D(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_Zero(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_Zero(1), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_Weight(0), data_direction, index)
        ElementConverterA(conv_buf, _HotKeys_StructVer5.Silo_Weight(1), data_direction, index)
    End Sub

    ''' <summary>
    ''' The body is empty, so the call returns False, the default Boolean. This table builds no
    ''' display grid.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    ''' <summary>
    ''' The grid-related overrides have no body, so calling them leaves the struct and the grid
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

#End Region ' Public Methods
#Region "Properties"

#Region " Structure of the command"
#Region " Properties for the structure"

    ''' <summary>
    ''' Like the getters that follow, it reads whichever struct matches Table_Version. The value
    ''' reflects the last buffer-to-struct copy, not a live controller read.
    ''' </summary>
    Public ReadOnly Property PreMinLevel As Byte
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Pre_Min_Level
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Pre_Min_Level
            End If

        End Get
    End Property

    Public ReadOnly Property PreMaxLevel As Byte
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Pre_Max_Level
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Pre_Max_Level
            End If

        End Get
    End Property

    ''' <summary>
    ''' Declared Default, so callers can write obj(i) to get a silo status. CopyData fills indices 0
    ''' and 1.
    ''' </summary>
    Default Public ReadOnly Property SiloStatus(index As Integer) As Byte
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Silo_Status(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Silo_Status(index)
            End If

        End Get
    End Property

    ''' <summary>
    ''' The first index runs 0 to 6 and the second 0 to 1, the same ranges CopyData uses to fill the
    ''' array.
    ''' </summary>
    Public ReadOnly Property Curtain(ByVal i As Integer, ByVal j As Integer) As Byte
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Curtain(i, j)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Curtain(i, j)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Signed 16-bit, unlike the Byte level fields above, so negative settings come through as they
    ''' are. The temperature and humidity getters below share this type.
    ''' </summary>
    Public ReadOnly Property LowAlarm As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Low_Alarm
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Low_Alarm
            End If

        End Get
    End Property

    Public ReadOnly Property HighAlarm As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.High_Alarm
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.High_Alarm
            End If

        End Get
    End Property

    Public ReadOnly Property PreHeatTemp As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Pre_Heat_Temp
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Pre_Heat_Temp
            End If

        End Get
    End Property

    Public ReadOnly Property PreTunnelTemp As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Pre_Tunnel_Temp
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Pre_Tunnel_Temp
            End If

        End Get
    End Property

    Public ReadOnly Property StdTunnelTempOn As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Std_Tunnel_Temp_On
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Std_Tunnel_Temp_On
            End If
        End Get
    End Property

    Public ReadOnly Property StdTunnelTempOff As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Std_Tunnel_Temp_Off
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Std_Tunnel_Temp_Off
            End If
        End Get
    End Property

    Public ReadOnly Property StdNaturalTempOn As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Std_natural_Temp_On
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Std_natural_Temp_On
            End If

        End Get
    End Property

    Public ReadOnly Property StdNaturalTempOff As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Std_natural_Temp_Off
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Std_natural_Temp_Off

            End If

        End Get
    End Property

    Public ReadOnly Property StdTargetHumidity As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Std_Target_Humidity
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Std_Target_Humidity
            End If

        End Get
    End Property

    ''' <summary>
    ''' CopyData fills indices 0 to 3. Another index is passed straight to the struct array.
    ''' </summary>
    Public ReadOnly Property BroodTemp(ByVal index As Integer) As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Brood_Temp(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Brood_Temp(index)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 3, as copied by CopyData.
    ''' </summary>
    Public ReadOnly Property MinVent(ByVal index As Integer) As Int16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.MinVent(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.MinVent(index)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Unsigned 16-bit like the other bird and silo getters. CopyData fills Bird_Ref at indices 0
    ''' and 1 only.
    ''' </summary>
    Public ReadOnly Property BirdRef(ByVal index As Integer) As UInt16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Bird_Ref(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Bird_Ref(index)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 2, as filled by CopyData. BirdLast and BirdCount use the same range.
    ''' </summary>
    Public ReadOnly Property BirdAverage(ByVal index As Integer) As UInt16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Bird_Average(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Bird_Average(index)
            End If

        End Get
    End Property

    Public ReadOnly Property BirdLast(ByVal index As Integer) As UInt16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Bird_Last(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Bird_Last(index)
            End If

        End Get
    End Property

    Public ReadOnly Property BirdCount(ByVal index As Integer) As UInt16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Bird_Count(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Bird_Count(index)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Indices 0 and 1. SiloZero and SiloWeight share this range.
    ''' </summary>
    Public ReadOnly Property SiloA2D(ByVal index As Integer) As UInt16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Silo_A2D(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Silo_A2D(index)
            End If

        End Get
    End Property

    Public ReadOnly Property SiloZero(ByVal index As Integer) As UInt16
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Silo_Zero(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Silo_Zero(index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Has no As clause, so the property type is Object and the element comes back boxed. Callers
    ''' must convert it themselves, unlike the typed silo getters.
    ''' </summary>
    Public ReadOnly Property SiloWeight(index As Integer)
        Get
            If Table_Version = 4 Then
                Return _HotKeys_Struct.Silo_Weight(index)
            ElseIf Table_Version = 5 Then
                Return _HotKeys_StructVer5.Silo_Weight(index)
            End If
            ' The only typed fallback among the shared getters. For any version other than 4 or 5
            ' the caller gets a boxed 0 rather than Nothing.
            Return 0
        End Get
    End Property
#End Region ' Properties for the structure
#End Region ' Structure of the command

#End Region ' Properties
#Region "Methods"
#End Region ' Methods
End Class
