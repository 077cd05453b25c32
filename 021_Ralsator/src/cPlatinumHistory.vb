Imports DalnoMex

Public Class cPlatinumHistory
    Inherits SolnoLio.cPlatinumTable
    Protected _lastDaySavedInDataBase As Integer  'Holds the day marking the lest day wrote to data base - this approach is new for file based tables.

    Protected _DeviceDBSize As Integer = 80
    Protected _Offset As Integer

    Protected _deleteLastRow As Boolean = False
    Protected _controllerGrowthDayReverseChanged As Boolean = False
#Region "Properties"

#End Region


    'Improve preformence and enable collect (and other other functions) to work without creatinng a fake vector
    ''' <summary>
    ''' Efficiency_CalculateOffset 
    ''' </summary>
    Public Overridable Function Efficiency_CalculateOffset() As Integer


        Try


            ' The growth day is passed as the controller record index and the last saved day as
            ' the number of records already held; the skip count returned is dropped and 1 is
            ' always returned.
            Efficiency_CalculateOffsetAndByteToRead(m_intGrowthDay, _lastDaySavedInDataBase)

            Return 1
        Catch ex As Exception

            Throw
        End Try
    End Function

#Region "___________________________________   Fixing data size rounding       _______________________________________________________"

    ''' <summary>
    ''' Efficiency_CalculateOffsetAndByteToRead 
    ''' </summary>
    ''' <param name="CurrentControllerRecordsIndex"></param>
    ''' <param name="NumberOfRecordsInDB"></param>
    ''' <param name="DeviceDBSize"></param>
    ''' <param name="FixedDataTable">False: On regular devices where first time reading data the DB contents are readed by the full Controller DB.
    ''' True: On devices where DB size is limited and fixed and missing data is filled with empty records.</param>
    ''' <returns>The number of records skipped; the new offset is saved in _Offset.</returns>
    ''' <remarks>Calculate how many bytes at the begin of the DB(for regular tables) or at the end of the DB (for regular fixed sized tables) 
    ''' should not be transfered.</remarks>
    Protected Overridable Function Efficiency_CalculateOffsetAndByteToRead(ByVal CurrentControllerRecordsIndex As Integer,
                                                                 ByVal NumberOfRecordsInDB As Integer,
                                                                 Optional ByVal DeviceDBSize As Integer = 0,
                                                                 Optional ByVal FixedDataTable As Boolean = False) As Integer

        Dim lastRowToRead, Skip As Integer

        ' Zero means the class default of 80 records.
        If DeviceDBSize = 0 Then DeviceDBSize = _DeviceDBSize

        Dim i As Integer = CurrentControllerRecordsIndex \ DeviceDBSize ' this is like FIX function only with integer returned.
        If i <> 0 Then
            ' For any whole block this equals index minus DeviceDBSize, e.g. index 170, size 80:
            ' 170 Mod 80 + 80 * 1 = 90.
            Skip = CurrentControllerRecordsIndex Mod DeviceDBSize + DeviceDBSize * (i - 1)  ' mod = remainder
            lastRowToRead = 0
        Else
            Skip = 0
            lastRowToRead = 0
        End If

        If FixedDataTable = True Then
            _Offset = NumberOfRecordsInDB - Skip
        Else
            '- 1 represent the change between index and actuall length
            _Offset = NumberOfRecordsInDB - 1 - Skip
        End If
        ' A negative offset, or more records stored than the controller reports, restarts from row
        ' 0 with one full block, or only the existing records while below one block.
        If _Offset < 0 Or NumberOfRecordsInDB > CurrentControllerRecordsIndex Then
            _Offset = lastRowToRead
            _BytesToRead = DeviceDBSize * struct_size
            If i = 0 Then
                _BytesToRead = CurrentControllerRecordsIndex * struct_size
            End If

        Else
            _BytesToRead = (CurrentControllerRecordsIndex - _Offset) * struct_size
            If i <> 0 Then
                ' Only records beyond those already stored are read, e.g. 170 - 165 = 5 records;
                ' when none are new, one record is still read so the last row is refreshed.
                _BytesToRead = (CurrentControllerRecordsIndex - NumberOfRecordsInDB) * struct_size
                If _BytesToRead = 0 Then _BytesToRead = struct_size
            End If

        End If
        Utilities.WriteLoggerFile("CommNsense - History", "Efficiency_CalculateOffset", m_intControllerID, m_intTableCommandID, vbTab & "CurrentControllerRecordsIndex = " & CurrentControllerRecordsIndex & vbCrLf & _
            vbTab & "Me.NumberOfRecordsInDB = " & NumberOfRecordsInDB & vbCrLf & _
            vbTab & "offset = " & _Offset & vbCrLf & _
            vbTab & "Me._bytesToRead = " & _BytesToRead, 0, True, True, "", False, False)

        ' This is the skip count, not the offset kept in _Offset.
        Return Skip

    End Function

#End Region

    ''' <summary>
    ''' Update Efficiency data base
    ''' </summary>
    Public Overridable Sub Efficiency_UpdateDB()

    End Sub
    ''' <summary>
    ''' Created the physical table
    ''' </summary>
    Public Overridable Sub CreateHistoryDBTable()


    End Sub

End Class
