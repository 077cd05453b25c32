Imports System.Threading
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The hot key tables of one controller that are open on screen. Each added table is read from
''' the controller again and again on one background thread, every READ_INTERVAL ms; after each
''' read the registered callbacks get {hot key number, house}: read complete (the site shows or
''' refreshes the window), read failed (the table is then dropped and reported removed), removed.
''' The callbacks run on the thread that added the table (the window's), when it has one.
''' The captions are the controller's hot key names, indexed by hot key number.
''' </summary>
Public Class clsHotKeysManager

    Public Const READ_INTERVAL As Integer = 1000

    Private Class HotKeyEntry
        Public Table As cTable
        Public HouseID As Integer
        Public HotKeyNumber As Byte
    End Class

    Private ReadOnly m_listStrCaptions As List(Of String)
    Private ReadOnly m_listHotKeys As New List(Of HotKeyEntry)
    Private m_actReadCompleteOK As Action(Of Integer())
    Private m_actReadFailed As Action(Of Integer())
    Private m_actHotKeyRemoved As Action(Of Integer())
    Private m_objSyncContext As SynchronizationContext
    Private m_objReadThread As Thread

    Public Sub New(ByVal HotKeysCaptions As List(Of String))
        m_listStrCaptions = HotKeysCaptions
    End Sub

    Public Sub RegisterForReadCompleteOKAction(ByVal ReadCompleteOK As Action(Of Integer()))
        m_actReadCompleteOK = ReadCompleteOK
    End Sub

    Public Sub RegisterForReadFailedAction(ByVal ReadFailed As Action(Of Integer()))
        m_actReadFailed = ReadFailed
    End Sub

    Public Sub RegisterForHotKeyRemoved(ByVal HotKeyRemoved As Action(Of Integer()))
        m_actHotKeyRemoved = HotKeyRemoved
    End Sub

    ''' <summary>
    ''' Starts reading the table for the house; a table already open for this hot key and house
    ''' is replaced.
    ''' </summary>
    Public Sub AddHotKeyTable(ByVal HotKeyTable As cTable, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte)
        If HotKeyTable Is Nothing Then Exit Sub
        m_objSyncContext = SynchronizationContext.Current
        SyncLock m_listHotKeys
            m_listHotKeys.RemoveAll(Function(w) w.HouseID = HouseID And w.HotKeyNumber = HotKeyNumber)
            m_listHotKeys.Add(New HotKeyEntry With {.Table = HotKeyTable, .HouseID = HouseID, .HotKeyNumber = HotKeyNumber})
            Utilities.WriteLoggerFile("clsHotKeysManager", "AddHotKeyTable", HouseID, 0, "Hot key " & HotKeyNumber & " (" & Caption(HotKeyNumber) & ") added")
            If m_objReadThread Is Nothing OrElse Not m_objReadThread.IsAlive Then
                m_objReadThread = New Thread(AddressOf ReadHotKeysLoop)
                m_objReadThread.IsBackground = True
                m_objReadThread.Start()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Stops reading the table (found by its name, house and hot key number). Returns False when
    ''' no such table is open.
    ''' </summary>
    Public Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean
        Dim intRemoved As Integer
        SyncLock m_listHotKeys
            intRemoved = m_listHotKeys.RemoveAll(Function(w) w.HouseID = HouseID And w.HotKeyNumber = HotKeyNumber And w.Table.ToString = HotKeyTableName)
        End SyncLock
        If intRemoved = 0 Then Return False
        Notify(m_actHotKeyRemoved, HotKeyNumber, HouseID)
        Return True
    End Function

    Private Function Caption(ByVal HotKeyNumber As Byte) As String
        If m_listStrCaptions IsNot Nothing AndAlso HotKeyNumber < m_listStrCaptions.Count Then Return m_listStrCaptions(HotKeyNumber)
        Return ""
    End Function

    Private Sub ReadHotKeysLoop()
        Do
            Dim listToRead As List(Of HotKeyEntry)
            SyncLock m_listHotKeys
                If m_listHotKeys.Count = 0 Then
                    m_objReadThread = Nothing
                    Exit Do
                End If
                listToRead = New List(Of HotKeyEntry)(m_listHotKeys)
            End SyncLock
            For Each entry As HotKeyEntry In listToRead
                SyncLock m_listHotKeys
                    If Not m_listHotKeys.Contains(entry) Then Continue For
                End SyncLock
                Dim boolReadOK As Boolean = False
                Try
                    If entry.Table.ReadData(CByte(entry.HouseID), 0US) Then
                        entry.Table.CopyData(DataDirection.TransferFromRotem)
                        ' As a table read: the rows and columns follow what was read.
                        entry.Table.SetRowsAndColsNum()
                        boolReadOK = True
                    End If
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsHotKeysManager", "ReadHotKeysLoop", entry.HouseID, 0, ex.ToString)
                End Try
                If boolReadOK Then
                    Notify(m_actReadCompleteOK, entry.HotKeyNumber, entry.HouseID)
                Else
                    ' A failed read is reported once and the hot key is closed.
                    Notify(m_actReadFailed, entry.HotKeyNumber, entry.HouseID)
                    RemoveHotKeyTable(entry.Table.ToString, entry.HouseID, entry.HotKeyNumber)
                End If
            Next
            Thread.Sleep(READ_INTERVAL)
        Loop
    End Sub

    Private Sub Notify(ByVal Callback As Action(Of Integer()), ByVal HotKeyNumber As Byte, ByVal HouseID As Integer)
        If Callback Is Nothing Then Exit Sub
        Dim HotKeyData As Integer() = {HotKeyNumber, HouseID}
        If m_objSyncContext IsNot Nothing Then
            m_objSyncContext.Send(Sub(state) Callback(HotKeyData), Nothing)
        Else
            Callback(HotKeyData)
        End If
    End Sub

End Class
