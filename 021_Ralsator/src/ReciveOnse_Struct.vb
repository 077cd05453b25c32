Imports DalnoMex
Imports Ralsator.modConsts

''' <summary>
''' Fields of the receive-once table (144) in the order ReciveOnse.CopyData reads them. Version 9
''' ends with the relay cards, pressure, reminder and temperature; version 10 (ReciveOnse_Struct_Ver10)
''' ends with the cards' PCI, the thermostat temperature, zero pressure and reminder. Classes, so
''' ReciveOnse can fill them through its late-bound field.
''' </summary>
Public Class ReciveOnse_Struct
    Public Temp_Unit As Byte
    Public Weight_Unit As Byte
    Public Length_Unit As Byte
    Public Capacity_unit As Byte
    Public Pressure_Unit As Byte
    Public Vent_Mode As Byte
    Public Growing_Zone As Byte
    Public C_Natural As Byte
    Public C_Tunnel As Byte
    ''' <summary>
    ''' Relays 1 to 80 at their own index; element 0 is read with them.
    ''' </summary>
    Public Relay_Func(NOF_RELAYS - 1) As Byte
    Public ana_out_func(NOF_ANALOG_OUT - 1) As Byte
    Public empte_house As Byte
    Public Dummy As Byte
    Public zero_pressure As Single
    ''' <summary>
    ''' Cards 1 to 16 at elements 0 to 15, and the extension card after them.
    ''' </summary>
    Public relay_cards(SWITCHED_CARDS) As Byte
    Public Pressure As Single
    Public reminder As Single
    Public temp As Short
    Public pci As PCI
    Public thermostat_temp As Short
End Class

''' <summary>
''' The version 10 layout: its PCI is set up for the version given.
''' </summary>
Public Class ReciveOnse_Struct_Ver10
    Inherits ReciveOnse_Struct

    Public Sub New(ByVal ver As TableVersion)
        pci.init(ver)
    End Sub
End Class
