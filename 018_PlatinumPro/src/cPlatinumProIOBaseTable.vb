Imports DalnoMex

''' <summary>
''' Base for device-based I/O tables. It keeps a snapshot of each grid row so that edits can be
''' flagged as unsaved changes.
''' </summary>
Public Class cPlatinumProIOBaseTable

    Inherits cPlatinumProTable

    Protected m_boolDataHasChange As Boolean

    'To monitor the data columns in order to determine if any changes has been done to the table
    'The key is the row in the table and the value is the List containing the data in the row in the table
    'and LAST index contains boolean indicating if change in data was done
    Protected m_objChangesMonitorTracker As Dictionary(Of Short, List(Of Object)) = New Dictionary(Of Short, List(Of Object))


    'Indexes in table monitor
    Protected Const CHANNEL_COLUMN As Byte = 0
    Protected Const FUNC_NAME_COLUMN As Byte = 1
    Protected Const DEVICE_NUMBER_COLUMN As Byte = 2
    'Indexes in database table                                                            
    Protected MONITOR_FLAG_INDEX As Byte = 2
    Protected m_intFirstDataColumnToMonitor As Byte = 1
    Protected m_intMonitorTrackerDataColumnCounter As Byte


    Public Overrides Function ReadData(ByRef buffer() As Byte, Primary As Byte, TableCommand As Byte, TableSize As UShort, Offset As UShort, TableVersion As TableVersion) As Boolean
        ' ReDim takes TableSize as the upper bound, so a TableSize of 10 gives 11 bytes (indexes 0
        ' to 10). Nothing is read here: the call only sizes the buffer and returns True.
        ReDim buffer(TableSize)

        Return True

    End Function

    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean

        ReDim conv_buf(m_intTotalTableDataSize)

        Return True

    End Function

    Public Overrides Function ReadData(Primary As Byte, bytes_to_read As UShort, offset As UShort) As Boolean

        ReDim conv_buf(bytes_to_read)

        Return True

    End Function

    Protected Overrides Sub CopyDataForReceive()


    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        ReDim conv_buf(m_intTotalTableDataSize)

    End Sub

    ''' <summary>
    ''' Snapshots only the monitored columns of each row and appends a False flag after them.
    ''' Dictionary.Add throws if a row key is already present, so the tracker must be empty before
    ''' this runs.
    ''' </summary>
    Protected Sub UpdateChangesMonitorTracker(dg_table As datagridTable)

        Dim intRowCounter As Integer
        Dim objRowData As List(Of Object)

        For intRowCounter = 0 To m_intTableTotalRows - 1

            objRowData = New List(Of Object)
            m_intMonitorTrackerDataColumnCounter = 0

            For intColumCounter As Integer = m_intFirstDataColumnToMonitor To m_intTableTotalColumns - 1

                objRowData.Add(dg_table.Item(intRowCounter, intColumCounter))
                m_intMonitorTrackerDataColumnCounter += 1

            Next

            ' The flag goes right after the copied cells. With the first monitored column at 1 and
            ' 5 columns in total, cells 1 to 4 fill indexes 0 to 3, so the flag is at index 4.
            MONITOR_FLAG_INDEX = m_intMonitorTrackerDataColumnCounter
            objRowData.Add(False)
            m_objChangesMonitorTracker.Add(intRowCounter, objRowData)

        Next


    End Sub

    ''' <summary>
    ''' The row must already be in the tracker, or Item throws. Numeric cells are compared through
    ''' Val, so "2" and 2.0 count as equal. A DBNull cell counts as unchanged only when the snapshot
    ''' holds "" or DBNull.
    ''' </summary>
    Protected Sub CheckChange(row As Short, dg_table As datagridTable)

        Dim objRowData As List(Of Object) = m_objChangesMonitorTracker.Item(row)
        Dim objValue As Object
        Dim booldifferenceFound As Boolean = False

        m_intMonitorTrackerDataColumnCounter = 0

        'Loop through all monitored columns
        For intColumCounter As Integer = m_intFirstDataColumnToMonitor To m_intTableTotalColumns - 1

            'If a difference was found we can exit
            If Not booldifferenceFound Then
                objValue = dg_table.Item(row, intColumCounter)

                If Not IsDBNull(objValue) Then
                    If IsDBNull(objRowData(m_intMonitorTrackerDataColumnCounter)) Then
                        booldifferenceFound = True
                        Exit For
                    Else
                        If IsNumeric(objRowData(m_intMonitorTrackerDataColumnCounter)) And IsNumeric(objValue) Then
                            'If the cells contain numeric values then they are compared as numbers
                            If Val(objRowData(m_intMonitorTrackerDataColumnCounter)) <> Val(objValue) Then
                                booldifferenceFound = True
                            End If
                        Else
                            'Otherwise the cells do not contain numerical values so they are compared as they are
                            If objRowData(m_intMonitorTrackerDataColumnCounter) <> objValue Then
                                booldifferenceFound = True
                            End If
                        End If
                    End If
                Else
                    If Convert.ToString(objRowData(m_intMonitorTrackerDataColumnCounter)) <> "" Then
                        booldifferenceFound = True
                    End If
                End If

                m_intMonitorTrackerDataColumnCounter += 1
            Else
                Exit For
            End If

        Next

        ' The flag is written only when it changes, so an edit reverted to the snapshot value
        ' clears it again.
        If objRowData(MONITOR_FLAG_INDEX) <> booldifferenceFound Then
            m_objChangesMonitorTracker.Remove(row)
            objRowData(MONITOR_FLAG_INDEX) = booldifferenceFound
            m_objChangesMonitorTracker.Add(row, objRowData)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when any row's flag is True. An empty tracker returns False.
    ''' </summary>
    Protected Function DataHasChange() As Boolean
        If IsNothing(m_objChangesMonitorTracker.Values.FirstOrDefault(Function(x) x(MONITOR_FLAG_INDEX) = True)) Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
