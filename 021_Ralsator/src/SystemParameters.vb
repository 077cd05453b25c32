' Wraps the system-parameters table on top of the SolnoLio platinum-table base. The constructor
' tags the instance with its command ID, hides the column header and allows sending.
' InitializeTable then picks the feed-quantity helper out of the related objects and sizes the
' parameter struct for the table version. It also fills the one-decimal format map and two
' localized option lists. CopyData chooses a version-specific copy routine.
Imports SolnoLio

Partial Public Class SystemParameters : Inherits SolnoLio.cPlatinumTable

    Protected m_objSystemParameters As SystemParameters_Struct


    ''' <summary>
    ''' Stays Nothing unless InitializeTable finds a related object whose runtime type name is
    ''' exactly "FeedQuantityUpdate".
    ''' </summary>
    Protected m_objFeedQuantityUpdate As FeedQuantityUpdate

    ''' <summary>
    ''' Maps a "StructName.Field" key to a one-decimal format string, so a value of 2.35 shows as
    ''' "2.4" or "2.3" depending on how String.Format rounds it.
    ''' </summary>
    Protected ParamsFormat As New Collection
    Protected SearchedValue As Object = ""

    '------------------------------------------------------------
    Protected header_rows() As Byte
    Protected header_rows_list As New List(Of Integer)
    Protected combo_rows As New List(Of Object)
    Protected Decimal_rows As New List(Of Object)
    '------------------------------------------------------------

    Private m_strListActiveFeeder As New List(Of String)
    Private Const ADVANCED As Integer = 1
    Protected m_listStrInOutAtticText As New List(Of String)

#Region "constructor & destructor"

    Sub New()
        MyBase.New()
        m_intTableCommandID = TableCommandType.SystemParameters
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub
#End Region

    Public Property GetSys_MinVent() As Sys_MinVent_Struct
        Get
            Return m_objSystemParameters.Min_Vent
        End Get
        Set(ByVal value As Sys_MinVent_Struct)
            m_objSystemParameters.Min_Vent = value
        End Set
    End Property

    Public Property GetSys_SoftMinMaxLevel() As Sys_MinMaxLevel_Struct
        Get
            Return m_objSystemParameters.Min_Max_Level
        End Get
        Set(ByVal value As Sys_MinMaxLevel_Struct)
            m_objSystemParameters.Min_Max_Level = value
        End Set
    End Property

    ''' <summary>
    ''' Run this once per instance: a second call re-adds the same keys to ParamsFormat, and
    ''' Collection.Add throws on a duplicate key.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim i As Integer

        For i = 0 To CType(_RelatedObjects, List(Of Object)).Count - 1
            ' Matching is done only by the runtime type name; if several related objects match,
            ' the last one in the list wins.
            Select Case CType(_RelatedObjects, List(Of Object)).Item(i).GetType.Name
                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = CType(_RelatedObjects, List(Of Object)).Item(i)
            End Select
        Next i

        ' The struct is initialized with Table_Version, so its contents follow the version
        ' reported through the base table.
        m_objSystemParameters.init(Table_Version)
        initParamFormatCollection()
        ' The position in the list is the option index: 0 is both bins, 1 is the bin-text followed
        ' by "1", and 2 is the bin-text followed by "2".
        m_strListActiveFeeder.AddRange({CStr(Language("PP_Both")), CStr(Language("PP_ActiveFeedBin") & "1"), CStr(Language("PP_ActiveFeedBin") & "2")})
        '----------------------------------------------------------------
        m_listStrInOutAtticText.AddRange({Language("PP_Out").ToString.ToUpper, Language("PP_Inside").ToString.ToUpper, Language("PP_Attic").ToString.ToUpper})
    End Sub

    ''' <summary>
    ''' Each key joins a struct type name and a field name with a dot; only the fields listed here
    ''' get an explicit one-decimal format.
    ''' </summary>
    Private Sub initParamFormatCollection()
        ParamsFormat.Add("{0:0.0}", "Sys_TempCurve_Struct.Reminder")
        ParamsFormat.Add("{0:0.0}", "Sys_TempCurve_Struct.Target_Hyst")
        ParamsFormat.Add("{0:0.0}", "Sys_TempCurve_Struct.Heater_Hyst")
        ParamsFormat.Add("{0:0.0}", "Sys_TempCurve_Struct.Fast_Cool_respond")
        ParamsFormat.Add("{0:0.0}", "Sys_TempCurve_Struct.Non_Brood_diff")
        ParamsFormat.Add("{0:0.0}", "Sys_RadiantHeaters_Struct.Rad_Diff")
        ParamsFormat.Add("{0:0.0}", "Sys_RadiantHeaters_Struct.High_Rad_Diff")
        ParamsFormat.Add("{0:0.0}", "Sys_MinMaxLevel_Struct.Soft_Diff")
        ParamsFormat.Add("{0:0.0}", "Sys_StaticPressure_Struct.Pressure_Low_Temp")
        ParamsFormat.Add("{0:0.0}", "Sys_StaticPressure_Struct.Pressure_Hi_Temp")
        ParamsFormat.Add("{0:0.0}", "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
        ParamsFormat.Add("{0:0.0}", "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
        ParamsFormat.Add("{0:0.0}", "Sys_CoolPad_Struct.Cool_Temp_Hyst")
        ParamsFormat.Add("{0:0.0}", "Sys_CoolPad_Struct.Cool_Hum_Hyst")
        ParamsFormat.Add("{0:0.0}", "Sys_Foggers_Struct.Foog_Temp_Hyst")
        ParamsFormat.Add("{0:0.0}", "Sys_Foggers_Struct.Foog_Hum_Hyst")
        ParamsFormat.Add("{0:0.0}", "Sys_EmergencySet_Struct.Back_High_Diff")
        ParamsFormat.Add("{0:0.0}", "Sys_EmergencySet_Struct.Backup_Low_Diff")

    End Sub

    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
        Return MyBase.TransmitData(Primery, offset)
    End Function

    ''' <summary>
    ''' Version 5 uses the Ver5 copy and version 6 the Ver6 copy; any version of 7 or higher, such
    ''' as 9, uses the Ver7 routine, and versions below 5 copy nothing.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 5 Then
            CopyDataVer5(data_direction)
        ElseIf Table_Version = 6 Then
            CopyDataVer6(data_direction)
        ElseIf Table_Version >= 7 Then
            CopyDataVer7(data_direction)
        End If
    End Sub

End Class
