' Holds the alarm settings passed between the PC and a controller as one record. It covers relay
' and scale-fault arrays, overflow and shortage thresholds with their light and delay bytes,
' low-feed limits and curve days, Single temperature limits, and alarm test timing. Sequential
' layout keeps the fields in declaration order. Array fields in a Structure start as Nothing, so
' Initialize must run before any element of the two arrays is used.
Option Strict On
Imports System.Runtime.InteropServices

'Commands from controler to PC Or from PC to controler
<StructLayout(LayoutKind.Sequential)>
Structure alarm_set_comm_Struct

    ''' <summary>
    ''' VBFixedArray(3) is an upper bound, so this declares four relay bytes, indexes 0 to 3.
    ''' </summary>
    <VBFixedArray(3)> Public Dry_Alarm_Relay() As Byte
    Public Dry_Alarm_Delay As Short
    Public Feed_OverFlow_Delay_min As Byte
    Public Feed_OverFlow_Relay As Byte
    ''' <summary>
    ''' An upper bound of 1 gives two Short entries.
    ''' </summary>
    <VBFixedArray(1)> Public Scales_Fault() As Short

    Public Alarm_Snooze As Byte
    Public Alarm_test_day As Byte

    Public OverFlow_At1 As UShort
    Public OverFlow_At2 As UShort
    Public OverFlow_At_Night As UShort
    Public OverFlow_Light As Byte
    Public OverFlow_Delay As Byte
    Public OverFlow_ExDelay As Byte
    Public Shortage As UShort
    Public Shortage_Light As Byte
    Public Shortage_Delay As Byte
    Public Shortage_Begin As Short
    Public Shortage_End As Short

    Public Low_Feed_1 As UShort
    Public Low_Feed_Begin As Short
    Public Low_Feed_End As Short
    Public Day1_Curve As Short
    Public Low_Feed_2 As UShort
    Public Day2_Curve As Short

    Public Circuit_Temp As Single
    Public Sens_Low_Alarm_Diff As Single
    Public Sens_High_Alarm_Diff As Single
    Public Sens_Low_Temp_Limit As Single
    Public Sens_high_Temp_Limit As Single
    Public Dummy As Byte

    Public Alarm_Delay As Short
    Public Alarm_Test_Begin As Short
    Public Alarm_Test_Sec As Short

#Region " Structure initialization - do not MODIFY "
    Sub Initialize()

        ' The ReDim bounds match the VBFixedArray attributes. If one is changed without the other,
        ' the allocated size no longer matches the declared size.
        ReDim Me.Dry_Alarm_Relay(3)
        ReDim Me.Scales_Fault(1)
    End Sub
#End Region
End Structure
