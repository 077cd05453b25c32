' Holds two lists of DeviceGroupDefinition, one for outputs and one for inputs, exposed through
' OutputDevicesGroupMap and InoutDevicesGroupMap.
Imports System.IO
Imports TeldaRo
Imports Microsoft.VisualBasic
Public Class DevicesGroup
    Private m_listObjOutputDevicesGroupsMap As List(Of DeviceGroupDefinition)

    Private m_listObjInputDevicesGroupsMap As List(Of DeviceGroupDefinition)

    Public Sub New()
        Me.m_listObjOutputDevicesGroupsMap = New List(Of DeviceGroupDefinition)
        Me.m_listObjInputDevicesGroupsMap = New List(Of DeviceGroupDefinition)
    End Sub

    Public Sub New(ByVal ConfigFile As String)
        If (File.Exists(ConfigFile)) Then

        End If
        ' Either constructor ends with two empty lists, so the properties never return Nothing
        ' after construction.
        Me.m_listObjOutputDevicesGroupsMap = New List(Of DeviceGroupDefinition)
        Me.m_listObjInputDevicesGroupsMap = New List(Of DeviceGroupDefinition)
    End Sub

    Public Property OutputDevicesGroupMap() As List(Of DeviceGroupDefinition)
        Get
            Return Me.m_listObjOutputDevicesGroupsMap
        End Get
        Set(ByVal value As List(Of DeviceGroupDefinition))
            ' The setters clear and refill the lists already held rather than replacing them, so
            ' references returned earlier by the getters see the new contents.
            Me.m_listObjOutputDevicesGroupsMap.Clear()
            Me.m_listObjOutputDevicesGroupsMap.AddRange(value)
        End Set
    End Property
    Public Property InoutDevicesGroupMap() As List(Of DeviceGroupDefinition)
        Get
            Return Me.m_listObjInputDevicesGroupsMap
        End Get
        Set(ByVal value As List(Of DeviceGroupDefinition))
            Me.m_listObjInputDevicesGroupsMap.Clear()
            Me.m_listObjInputDevicesGroupsMap.AddRange(value)
        End Set
    End Property

    Private Sub Load()
    End Sub

End Class
