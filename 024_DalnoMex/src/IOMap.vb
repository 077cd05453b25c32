' Keeps two lists of DeviceConfigData, one for output devices and one for sensors, which
' InoutDevicesMap exposes. Both setters replace list contents in place, and Dispose hands each
' list once to Utilities.DisposeObject.
Imports TeldaRo

Public Class IOMap
    Implements IDisposable
    Private m_listObjOutputsMap As List(Of DeviceConfigData)


    Private m_listObjSensorsMap As List(Of DeviceConfigData)
    Public Sub New()
        Me.m_listObjOutputsMap = New List(Of DeviceConfigData)
        Me.m_listObjSensorsMap = New List(Of DeviceConfigData)
    End Sub

    Public Property OutputDevicesMap() As List(Of DeviceConfigData)
        Get
            Return Me.m_listObjOutputsMap
        End Get
        Set(ByVal value As List(Of DeviceConfigData))
            ' Clearing and refilling keeps the same list instance, so callers holding the getter's
            ' reference see the new items.
            Me.m_listObjOutputsMap.Clear()
            Me.m_listObjOutputsMap.AddRange(value)
        End Set
    End Property


    Public Property InoutDevicesMap() As List(Of DeviceConfigData)
        Get
            Return Me.m_listObjSensorsMap
        End Get
        Set(ByVal value As List(Of DeviceConfigData))
            Me.m_listObjSensorsMap.Clear()
            Me.m_listObjSensorsMap.AddRange(value)
        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeat calls do nothing; it is set even when disposing is False, and
        ' the lists reach Utilities.DisposeObject only when disposing is True.
        If Not Me.disposedValue Then
            If disposing Then
                Utilities.DisposeObject(Me.m_listObjOutputsMap)
                Utilities.DisposeObject(Me.m_listObjSensorsMap)

            End If

        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
