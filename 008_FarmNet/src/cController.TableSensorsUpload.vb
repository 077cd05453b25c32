' Prepares a collected controller table for upload to the sensors database and passes it to
' m_objSensorsDBManager.UploadData. UploadTableSensorsRead runs only when the manager is active,
' unless offline mode is configured. It copies the table data if none was passed and renames scale
' tables and columns by scale mode. It then drops tables missing from the collect list and
' reshapes columns through ConvertDisplayedTableForUpload or AddGrowthdayColumnForUpload before
' uploading. GetMaxDevicesForGroup counts relay names or analog sensor codes by substring, and its
' list getters return Nothing in this class.
Imports DalnoMex
Imports ZalviNo.Common
Imports ZalviNo
Imports System.Runtime.InteropServices
Imports Communication
Imports SpreadsheetLight

Partial Public MustInherit Class cController

#Region "Protected"

#End Region

#Region "Private"




    ''' <summary>
    ''' Counts upper-cased names that contain a group's marker substrings, so matches can overlap:
    ''' names {"COOL_1","COOL_PAD_1"} give Cool 2 and CoolPad 1. Silo is a fixed 2 and an unknown
    ''' group name gives 0.
    ''' </summary>
    Protected Overridable Function GetMaxDevicesForGroup(DeviceGroupName As String, Optional _TypeOfIO As TypeOfIO = TypeOfIO.Analog) As Integer
        Dim listDeviceNames As List(Of String) = GetRelaysNames()
        Dim listSensorsCodes As List(Of String) = GetAnalogSensorsCodes()
        ' Temperature reads sensor codes and every other group reads relay names; a Nothing list
        ' for the group being asked returns 0 before the Select, so no query runs on Nothing.
        If listDeviceNames Is Nothing And Not DeviceGroupName = "Temperature" Then Return 0
        If listSensorsCodes Is Nothing And DeviceGroupName = "Temperature" Then Return 0

        Select Case DeviceGroupName
            ' Any code holding both AIR and a T counts, e.g. "AIR_TEMP_1".
            Case "Temperature" : Return listSensorsCodes.Where(Function(x) x.ToUpper.Contains("AIR") And (x.ToUpper.Contains("T"))).Count
            Case "Silo" : Return 2
            Case "Heat" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("HEAT")).Count
            Case "RadiantLow" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("LOW")).Count
            Case "RadiantHigh" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("HIGH")).Count
            Case "TunnelFan" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("TUN_FAN")).Count
            Case "ExhaustFan" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("EXH_FAN")).Count
            Case "StirFan" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("STIRFAN")).Count
            Case "Cool" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("COOL")).Count
            Case "CoolPad" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("COOL_PAD")).Count
            Case "Fogger" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("FOGGER")).Count
            Case "TunnelOpen" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("TUNNEL_OP")).Count
            ' Both parts may sit anywhere in the name, e.g. "CURT_1_OP" counts.
            Case "CurtainOpen" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("CURT") And x.ToUpper.Contains("OP")).Count
            Case "InletOpen" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("INLET_OP")).Count
            Case "ExtraSystem" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("EXT_SYS")).Count
            ' Plain Water leaves out names with MAIN, BYPASS, LINE or ON_DEMAND, which the
            ' WaterMain, WaterBypass, WaterLine and WaterOnDemand cases count instead.
            Case "Water" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("WATER") And Not (x.ToUpper.Contains("MAIN") Or x.ToUpper.Contains("BYPASS") Or x.ToUpper.Contains("LINE") Or x.ToUpper.Contains("ON_DEMAND"))).Count
            Case "Feed" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("FEED")).Count
            Case "Auger" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("AUGER")).Count
            Case "WaterMain" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("MAIN")).Count
            Case "WaterBypass" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("BYPASS")).Count
            Case "WaterLine" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("LINE")).Count
            Case "WaterOnDemand" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("ON_DEMAND")).Count
            Case "Light" : Return listDeviceNames.Where(Function(x) x.ToUpper.Contains("LIGHT")).Count

        End Select
        Return 0

    End Function


    Protected Overridable Function GetInstalledRelaysNames() As List(Of String)

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing here, so GetMaxDevicesForGroup gives 0 for every non-Temperature group
    ''' unless a derived class overrides this.
    ''' </summary>
    Protected Overridable Function GetRelaysNames() As List(Of String)

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing here, so the Temperature count is 0 unless a derived class overrides this.
    ''' </summary>
    Protected Overridable Function GetAnalogSensorsCodes() As List(Of String)

        Return Nothing
    End Function

    ''' <summary>
    ''' Omitted SensorsReadsData is filled from the table object and omitted TableCollected defaults
    ''' to TableObj; the uploaded signature comes from TableCollected.
    ''' </summary>
    Private Sub UploadTableSensorsRead(TableSignature As UInt32, Optional SensorsReadsData As DataTable = Nothing, Optional TableCollected As Object = Nothing)

        ' Online mode needs an active manager, while offline mode skips that check and points the
        ' manager at the history folder.
        If Not modGlobals.config_set.SensorsUpload_Set.SensorDBOfflineMode Then
            If Not m_objSensorsDBManager.IsActive Then Exit Sub
        Else

            m_objSensorsDBManager.OffLineMode = True
            m_objSensorsDBManager.OfflineDataPath = modConsts.HistoryFolder
            m_objSensorsDBManager.SaveOfflineData = modGlobals.config_set.SensorsUpload_Set.SaveSensorDBOfflineModeData
        End If

        If SensorsReadsData Is Nothing Then
            ' Works on a Copy so the renames and column changes below leave the table object's own
            ' data untouched.
            If Utilities.IsVelvonoTableObject(TableObj, "cHistoryTable") Then
                SensorsReadsData = DirectCast(TableObj, SolnoLio.cHistoryTable).TableDB.Copy
            Else
                SensorsReadsData = m_dtObjTableData.GetDataTable.Copy
            End If
            ' The requested history key becomes the table name that the scale and collect-list
            ' checks below compare against.
            SensorsReadsData.TableName = m_strHistoryTableRequestedKey
        End If

        Dim addSexedInKey As String = ""
        Dim TableSignaturee As UInt64 = 0

        m_objTablesConfigurator.ScaleMode = Me.ScaleMode
        ' Adults keeps an empty suffix, sexed gives " Sexed" and mixed gives " Mixed".
        If m_objTablesConfigurator.ScaleMode <> ScaleMode.adults Then
            addSexedInKey = " Sexed"
            If m_objTablesConfigurator.ScaleMode = ScaleMode.mixed Then addSexedInKey = " Mixed"
        End If


        If SensorsReadsData.TableName.ToLower.Contains("scale") Then 'due to after add the sexed and mixed tables changed the table key name
            ' Controllers whose class name contains "ac2000" always upload scale data under the
            ' plain name "Scale".
            If Me.GetType.Name.ToLower.Contains("ac2000") Then
                SensorsReadsData.TableName = "Scale"
            Else
                ' Trim drops the leading space, e.g. sexed mode gives "Scale History Sexed".
                SensorsReadsData.TableName = "Scale History " & Trim(addSexedInKey)

                For ColumnIndex As Integer = 0 To SensorsReadsData.Columns.Count - 1
                    ' Replace works on any part of the name: in sexed mode "Scale1Female1Avg"
                    ' becomes "Scale1Avg", otherwise it becomes "Female1Avg".
                    If m_objTablesConfigurator.ScaleMode = ScaleMode.sexed Then
                        SensorsReadsData.Columns(ColumnIndex).ColumnName = SensorsReadsData.Columns(ColumnIndex).ColumnName.Replace("Scale1Female1", "Scale1")
                        SensorsReadsData.Columns(ColumnIndex).ColumnName = SensorsReadsData.Columns(ColumnIndex).ColumnName.Replace("Scale2Male1", "Scale2")

                    Else 'mixed or adults
                        SensorsReadsData.Columns(ColumnIndex).ColumnName = SensorsReadsData.Columns(ColumnIndex).ColumnName.Replace("Scale1Female1", "Female1")
                        SensorsReadsData.Columns(ColumnIndex).ColumnName = SensorsReadsData.Columns(ColumnIndex).ColumnName.Replace("Scale2Male1", "Male1")
                    End If
                Next
            End If

        End If


        ' The collect list is fetched from the manager once and then kept on the instance.
        If Me.m_listStrNamesOfTablesSelectedForCollect Is Nothing Then
            Me.m_listStrNamesOfTablesSelectedForCollect = m_objSensorsDBManager.TablesToCollect
        End If

        ' When no collect list is available, the filter is skipped and every table uploads.
        If Me.m_listStrNamesOfTablesSelectedForCollect IsNot Nothing Then

            Dim blnTableSelectForCollect As Boolean = False
            If SensorsReadsData.TableName <> "Main Screen" Then

                ' Names match case-insensitively, and any scale entry in the list lets through any
                ' scale table, whatever suffix was added above.
                For Each TheTableName In Me.m_listStrNamesOfTablesSelectedForCollect
                    If TheTableName.ToLower = SensorsReadsData.TableName.ToLower Then
                        blnTableSelectForCollect = True
                    ElseIf TheTableName.ToLower.Contains("scale") AndAlso SensorsReadsData.TableName.ToLower.Contains("scale") Then

                        blnTableSelectForCollect = True
                    End If

                Next
            Else
                blnTableSelectForCollect = True
            End If

            ' Offline mode lets every table through, whatever the list says.
            If config_set.SensorsUpload_Set.SensorDBOfflineMode Then
                blnTableSelectForCollect = True
            End If

            If Not blnTableSelectForCollect Then
                Utilities.WriteLoggerFile("cController", "UploadTableSensorsRead", Me.m_intControllerNumber, 0, "Table Name: " & SensorsReadsData.TableName & " Not Exist In The List", 0, True, False, "", False, True)
                Exit Sub
            End If
        End If



        ' TableCollected is late-bound, so members such as ColumnsCaptionsKeys are resolved at run
        ' time on whatever object is passed.
        If TableCollected Is Nothing Then TableCollected = TableObj

        If TableCollected IsNot Nothing Then
            Dim ColumnsCaptionsKeys As List(Of String) = TableCollected.ColumnsCaptionsKeys

            If ColumnsCaptionsKeys IsNot Nothing Then ' add to support many tables for one table object 
                ' Tables flagged ConvertDataForUpload are flattened into one row; others keep
                ' their rows and get columns renamed by translated caption key.
                If CBool(TableCollected.ConvertDataForUpload) Then

                    SensorsReadsData = ConvertDisplayedTableForUpload(SensorsReadsData, TableCollected)
                Else

                    ' Renaming is by position, so the table needs at least as many columns as
                    ' there are caption keys, or Columns(ColumnIndex) fails.
                    For ColumnIndex As Integer = 0 To ColumnsCaptionsKeys.Count - 1
                        SensorsReadsData.Columns(ColumnIndex).ColumnName = m_objLanguageControl(ColumnsCaptionsKeys(ColumnIndex), 1)
                    Next
                End If
            Else
                ' Without caption keys the columns stay as they are and only a growth day column
                ' is ensured.
                If TableMissingGrowthDayColumn(SensorsReadsData) Then
                    AddGrowthdayColumnForUpload(SensorsReadsData)
                End If
            End If

            ' AC2000 controllers get an extra empty TimeDistinction column before upload.
            If Me.m_enumControllerType = ControllerType.AC2000 Then SensorsReadsData.Columns.Add("TimeDistinction")
            ' The signature stays 0 when there is no table object.
            TableSignaturee = TableCollected.TableHistorySignature
        End If

        m_objSensorsDBManager.UploadData(SensorsReadsData,
                                               Me.m_intControllerNumber,
                                               0,
                                               Me.m_enumControllerType,
                                               Me.m_intFlockNumber,
                                               m_objTablesConfigurator.LengthUnit,
                                               m_objTablesConfigurator.WeightUnit,
                                               m_objTablesConfigurator.TemperatureUnit,
                                               m_objTablesConfigurator.PressureUnit,
                                               m_objTablesConfigurator.CapacityUnit,
                                               m_objTablesConfigurator.SpeedUnit,
                                               TableSignaturee)
    End Sub

    ''' <summary>
    ''' Reads cells row by row, left to right, from the start row and column into consecutive
    ''' caption-key columns of one new row. A 3x3 grid with start 1,1 reads (1,1),(1,2),(2,1),(2,2)
    ''' into keys 0 to 3, so there must be at least as many keys as cells read. A missing growth day
    ''' column is added and set to m_intGrowthDay.
    ''' </summary>
    Private Function ConvertDisplayedTableForUpload(ByRef dtOrginalDataFormat As DataTable, objTableCollected As Object) As DataTable

        Dim listColumnsNames As List(Of String) = objTableCollected.ColumnsCaptionsKeys
        Dim dtNewFormat As New DataTable(dtOrginalDataFormat.TableName)

        Dim newRow As DataRow
        Dim intRowStartAt As Int16
        Dim intColumnStartAt As Int16
        Dim intNewTableColumnIndex As Int16

        If TableMissingGrowthDayColumn(dtOrginalDataFormat) Then
            dtNewFormat.Columns.Add("GrowthDay")
        End If

        For intColumnIndex As Integer = 0 To listColumnsNames.Count - 1
            dtNewFormat.Columns.Add(listColumnsNames(intColumnIndex))
        Next

        newRow = dtNewFormat.NewRow

        intRowStartAt = CShort(objTableCollected.StartRowIndexForConvertDataForUpload)
        intColumnStartAt = CShort(objTableCollected.StartColumnIndexForConvertDataForUpload)
        intNewTableColumnIndex = 0

        If dtNewFormat.Columns.Contains("GrowthDay") Then newRow("GrowthDay") = m_intGrowthDay
        For iRow As Integer = intRowStartAt To dtOrginalDataFormat.Rows.Count - 1
            For iColumn As Integer = intColumnStartAt To dtOrginalDataFormat.Columns.Count - 1

                ' intNewTableColumnIndex is never reset between rows, which is how later rows
                ' continue into the next caption keys.
                newRow(listColumnsNames(CInt(intNewTableColumnIndex))) = dtOrginalDataFormat.Rows(iRow).Item(iColumn)
                intNewTableColumnIndex = intNewTableColumnIndex + CShort(1)

            Next
        Next
        dtNewFormat.Rows.Add(newRow)

        ' The source table is disposed here, so the caller must use only the returned table, as
        ' UploadTableSensorsRead does by reassigning.
        Utilities.DisposeObject(dtOrginalDataFormat)

        Return dtNewFormat
    End Function

    ''' <summary>
    ''' Returns False as soon as a column named "growthday", "growth_day" or "day" is found;
    ''' otherwise True.
    ''' </summary>
    Private Function TableMissingGrowthDayColumn(SensorsReadsData As DataTable) As Boolean
        Dim listGrowthRelatedColumns As New List(Of String) From {"growthday", "growth_day", "day"}
        For Each updateColumn In listGrowthRelatedColumns
            If SensorsReadsData.Columns.IndexOf(updateColumn) >= 0 Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the table with GrowthDay first, then every original column added by name only, so
    ''' the new columns use the default String type.
    ''' </summary>
    Private Sub AddGrowthdayColumnForUpload(ByRef UploadData As DataTable)
        Dim dtNewFormat As New DataTable(UploadData.TableName)
        Dim newRow As DataRow
        Dim columnIndxForDayWithDate As Integer = -1
        Dim wantedDate As DateTime
        dtNewFormat.Columns.Add("GrowthDay")
        For iColumn As Integer = 0 To UploadData.Columns.Count - 1
            ' Only the first column whose name contains "date" is used for the day.
            If UploadData.Columns(iColumn).ColumnName.ToLower.Contains("date") And columnIndxForDayWithDate = -1 Then
                columnIndxForDayWithDate = iColumn
            End If
            dtNewFormat.Columns.Add(UploadData.Columns(iColumn).ColumnName)
        Next
        For iRow As Integer = 0 To UploadData.Rows.Count - 1
            newRow = dtNewFormat.NewRow
            ' CDate throws if the date cell cannot be converted, e.g. on DBNull.
            If columnIndxForDayWithDate > -1 Then wantedDate = CDate(UploadData.Rows(iRow).Item(columnIndxForDayWithDate))

            ' The value is the day of the month of that row's date (15 March gives 15), or
            ' m_intGrowthDay when no date column exists; IIf evaluates both branches, but
            ' wantedDate is only read when a date column was found.
            newRow("GrowthDay") = IIf(columnIndxForDayWithDate = -1, m_intGrowthDay, wantedDate.Day)
            For iColumn As Integer = 0 To UploadData.Columns.Count - 1
                newRow(UploadData.Columns(iColumn).ColumnName) = UploadData.Rows(iRow).Item(iColumn)
            Next
            dtNewFormat.Rows.Add(newRow)
        Next
        ' Reset clears the caller's table; because the parameter is ByRef, the caller's variable
        ' is then replaced by a copy of the rebuilt table before the temporary is disposed.
        UploadData.Reset()
        UploadData = dtNewFormat.Copy
        Utilities.DisposeObject(dtNewFormat)
    End Sub
#End Region

#Region "Shared"
#Region "Shared Variables"


#End Region

#End Region

End Class
