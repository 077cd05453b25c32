' Stores the controller's control-mode settings as one byte per field and chooses which concrete
' table object to create. CreateTable first initializes the table, then picks a pigs or broiler
' variant from PlatinumType, then fills HeatModeStrings according to MemoryVersion before
' returning the chosen object.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio
Public Class ControlMode
    Inherits cPlatinumTableFactoryWrapper


    ''' <summary>
    ''' Holds one byte per setting. Derived tables exchange these fields with the controller buffer
    ''' and with the grid.
    ''' </summary>
    Protected Structure ControlMode_Struct
        Public House_Mode As Byte
        Public Temp_Curve As Byte
        Public Min_Vent As Byte
        Public Ntrl_Vent As Byte
        Public Tunnel As Byte
        Public Min_Max As Byte
        Public Empty_House As Byte
        Public VarHeatMode As Byte
        Public Heat_Cycle As Byte
    End Structure
    Protected m_structControlMode As ControlMode_Struct
   
    ''' <summary>
    ''' Display names for VarHeatMode, indexed by its stored byte.
    ''' </summary>
    Protected HeatModeStrings As New List(Of String)
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 43
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub
    Public Overrides Function CreateTable(TablePreferncesSet As Object) As cTable
        InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case PlatinumType
            Case DalnoMex.ControllerType.PlatinumPigs, DalnoMex.ControllerType.PlatinumPigsHV
                m_objActiveObject = CreateObjectReference("ControlModePigs", False, True)
            Case Else
                m_objActiveObject = CreateObjectReference("ControlModeBroiler", False, True)
        End Select
        ' Versions 1 to 18 offer two heat modes. Version 19 and later add Linear Valve as index 2.
        Select Case MemoryVersion
            Case 1 To 18
                HeatModeStrings.AddRange(New String() {"Proportional", "Linear"})
            Case Else
                HeatModeStrings.AddRange(New String() {"Proportional", "Linear", "Linear Valve"})
        End Select
        Return m_objActiveObject
    End Function
End Class
