' Keeps a mortality history table filled from controller data blocks, then shows it in a grid and
' a chart. The constructor names fifteen columns in three groups: mortality, culled, total,
' percent and update, each for total, male and female. It also sizes one record from the
' controller structure. CopyData walks each record of a block from conv_buf into a
' MortalityHistoryRecordData through UpdateData. AddReceivedRecordToDB takes queued records one at
' a time and turns each into a DataTable row, scaling percent values on the way. Header text comes
' from SetLanguageColumnsNames and is applied by PrepareGridForDisplay, while LoadChart charts a
' copy of the table with the percent and update columns removed.
Option Strict Off
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports DalnoMex

Public Class PlatinumHistoryMortality
    Inherits cPlatinumHistoryBaseClass

    Public Sub New()
        MyBase.New()

        _ShowColumnsHeader = True

        ' The temporary record exists only so its ControllerData size can be measured, and it is
        ' disposed right after.
        m_objHistoryRecord = New MortalityHistoryRecordData

        struct_size = sizeof(m_objHistoryRecord.ControllerData)
        DisposeObject(m_objHistoryRecord)

        m_strTableName = "Mortality"
        ' These names must match the Item keys used in AddReceivedRecordToDB. The list is filled
        ' before CreateHistoryDBTable is called.
        m_strListDBTableColumnsNames.AddRange(New String() {"TotalMortality", "TotalCulled", "TotalTotal", "TotalPercent", "TotalUpdate",
                                                            "MaleMortality", "MaleCulled", "MaleTotal", "MalePercent", "MaleUpdate",
                                                            "FemaleMortality", "FemaleCulled", "FemaleTotal", "FemalePercent", "FemaleUpdate"})

        CreateHistoryDBTable()

        select_last_row = True

        m_intRecordSize = struct_size
        ' The buffer holds 80 records. If the measured size is 36 bytes (twelve Shorts plus three
        ' Integers, unpadded), this gives 2880 bytes.
        m_intControllersHistoryBufferSizeInBytes = CInt(80 * m_intRecordSize)

    End Sub

    ''' <summary>
    ''' Fields are grouped male, female, total within each quantity, but CopyData reads each group
    ''' in total, male, female order. The order of the fields here does not set the wire order.
    ''' </summary>
    Private Structure MortalityControllerData

        Dim MaleMortality As Short
        Dim FemaleMortality As Short
        Dim TotalMortality As Short

        Dim MaleCulled As Short
        Dim FemaleCulled As Short
        Dim TotalCulled As Short

        Dim MaleTotal As Short
        Dim FemaleTotal As Short
        Dim TotalTotal As Short

        Dim MalePercent As Short
        Dim FemalePercent As Short
        Dim TotalPercent As Short

        Dim MaleUpdate As Integer
        Dim FemaleUpdate As Integer
        Dim TotalUpdate As Integer

    End Structure

    ''' <summary>
    ''' One value per ControllerData field, used only to pick the target field in UpdateData.
    ''' </summary>
    Private Enum MortalityStructMember
        MaleMortality
        FemaleMortality
        TotalMortality
        MaleCulled
        FemaleCulled
        TotalCulled
        MaleTotal
        FemaleTotal
        TotalTotal
        MalePercent
        FemalePercent
        TotalPercent
        MaleUpdate
        FemaleUpdate
        TotalUpdate
    End Enum

    Private Structure MortalityHistoryRecordData

        Dim GrowthDay As Short
        Dim RecordIndex As Long
        Dim ControllerData As MortalityControllerData

        ''' <summary>
        ''' Value arrives as Object and is converted with CShort or CInt to the field's type. A
        ''' value outside that type's range raises OverflowException instead of being truncated. An
        ''' enum value with no matching Case leaves the record unchanged.
        ''' </summary>
        Public Sub UpdateData(MemberToUpdate As MortalityStructMember, Value As Object)

            Select Case MemberToUpdate

                Case MortalityStructMember.FemaleCulled
                    ControllerData.FemaleCulled = CShort(Value)
                Case MortalityStructMember.FemaleMortality
                    ControllerData.FemaleMortality = CShort(Value)
                Case MortalityStructMember.FemalePercent
                    ControllerData.FemalePercent = CShort(Value)
                Case MortalityStructMember.FemaleTotal
                    ControllerData.FemaleTotal = CShort(Value)
                Case MortalityStructMember.FemaleUpdate
                    ControllerData.FemaleUpdate = CInt(Value)
                Case MortalityStructMember.MaleCulled
                    ControllerData.MaleCulled = CShort(Value)
                Case MortalityStructMember.MaleMortality
                    ControllerData.MaleMortality = CShort(Value)
                Case MortalityStructMember.MalePercent
                    ControllerData.MalePercent = CShort(Value)
                Case MortalityStructMember.MaleTotal
                    ControllerData.MaleTotal = CShort(Value)
                Case MortalityStructMember.MaleUpdate
                    ControllerData.MaleUpdate = CInt(Value)
                Case MortalityStructMember.TotalCulled
                    ControllerData.TotalCulled = CShort(Value)
                Case MortalityStructMember.TotalMortality
                    ControllerData.TotalMortality = CShort(Value)
                Case MortalityStructMember.TotalPercent
                    ControllerData.TotalPercent = CShort(Value)
                Case MortalityStructMember.TotalTotal
                    ControllerData.TotalTotal = CShort(Value)
                Case MortalityStructMember.TotalUpdate
                    ControllerData.TotalUpdate = CInt(Value)

            End Select

        End Sub

    End Structure

    Protected Overrides Sub AddReceivedRecordToDB()

        ' Each call consumes exactly one queued record and adds exactly one row.
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' Val turns the stored index into a Double before it goes into the list of added indexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        m_objTableRecordToAdd.Item("MaleMortality") = m_objQueueRecord.ControllerData.MaleMortality
        m_objTableRecordToAdd.Item("FemaleMortality") = m_objQueueRecord.ControllerData.FemaleMortality
        m_objTableRecordToAdd.Item("TotalMortality") = m_objQueueRecord.ControllerData.TotalMortality

        m_objTableRecordToAdd.Item("MaleCulled") = m_objQueueRecord.ControllerData.MaleCulled
        m_objTableRecordToAdd.Item("FemaleCulled") = m_objQueueRecord.ControllerData.FemaleCulled
        m_objTableRecordToAdd.Item("TotalCulled") = m_objQueueRecord.ControllerData.TotalCulled

        m_objTableRecordToAdd.Item("MaleTotal") = m_objQueueRecord.ControllerData.MaleTotal
        m_objTableRecordToAdd.Item("FemaleTotal") = m_objQueueRecord.ControllerData.FemaleTotal
        m_objTableRecordToAdd.Item("TotalTotal") = m_objQueueRecord.ControllerData.TotalTotal

        ' Percent values arrive as hundredths in a Short, so a raw 1250 is stored as 12.5.
        m_objTableRecordToAdd.Item("MalePercent") = m_objQueueRecord.ControllerData.MalePercent / 100
        m_objTableRecordToAdd.Item("FemalePercent") = m_objQueueRecord.ControllerData.FemalePercent / 100
        m_objTableRecordToAdd.Item("TotalPercent") = m_objQueueRecord.ControllerData.TotalPercent / 100

        m_objTableRecordToAdd.Item("MaleUpdate") = m_objQueueRecord.ControllerData.MaleUpdate
        m_objTableRecordToAdd.Item("FemaleUpdate") = m_objQueueRecord.ControllerData.FemaleUpdate
        m_objTableRecordToAdd.Item("TotalUpdate") = m_objQueueRecord.ControllerData.TotalUpdate

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)

    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()

        ' Both collections are cleared first so a repeated call does not stack duplicate names or
        ' add the table key twice.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' The loop runs to Count - 2, so it fetches one header string fewer than there are names
        ' in the list, with keys MortalityHistoryColumnsHeader0 upward.
        For i As Integer = 0 To (m_strListDBTableColumnsNames.Count - 2)
            m_strListLanguageColumnsNames.Add(Language("MortalityHistoryColumnsHeader" & i).ToString)
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        ' The same offset is passed to every conversion call. The sequence of calls below defines
        ' the per-record byte layout in conv_buf: twelve Shorts, then three Integers. Reordering
        ' or dropping a call shifts every later field and record.
        Dim offset As Integer = 1
        Dim Short_conv As Short
        Dim Int_conv As Integer

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            ' A fresh record per iteration keeps values from the previous record from leaking into
            ' fields that are not set.
            m_objHistoryRecord = New MortalityHistoryRecordData

            ' Within each group the first value read is the total, then male, then female, unlike
            ' the structure's field order.
            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.TotalMortality, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.MaleMortality, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.FemaleMortality, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.TotalCulled, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.MaleCulled, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.FemaleCulled, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.TotalTotal, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.MaleTotal, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.FemaleTotal, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.TotalPercent, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.MalePercent, Short_conv)

            ElementConverterA(conv_buf, Short_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.FemalePercent, Short_conv)

            ' The three update counters are Integers, so they use Int_conv rather than the Short
            ' buffer.
            ElementConverterA(conv_buf, Int_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.TotalUpdate, Int_conv)
            ElementConverterA(conv_buf, Int_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.MaleUpdate, Int_conv)
            ElementConverterA(conv_buf, Int_conv, data_direction, offset)
            m_objHistoryRecord.UpdateData(MortalityStructMember.FemaleUpdate, Int_conv)

            ' Called once per record, after all fifteen fields have been converted.
            AdvancedOffsetsAndGrowthDay()

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try

            Dim i As Integer

            ' Headers are indexed by grid column number, so the language list needs at least
            ' m_intTableTotalColumns entries. A shorter list throws, which is caught below and
            ' makes the method return False.
            For i = 0 To (m_intTableTotalColumns - 1)
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True                         ' set the grid for "read only" mode

            ' Freezing column 0 keeps it visible while the other columns scroll horizontally, with
            ' a thicker divider marking the split.
            dg_display.TheDataGrid.Columns(0).Frozen = True                ' freeze 1st column 
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3             ' line (divider) thickness

            Return True

        Catch ex As Exception
            ' Errors are reported to the user and turned into a False result instead of being
            ' rethrown.
            Windows.Forms.MessageBox.Show(ex.Message, "Mortality::PrepareGridForDisplay")
            Return False
        End Try

    End Function

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim dt As New DataTable

        ' Copy gives the chart its own table, so removing columns below leaves the grid's table
        ' intact.
        dt = dg_table.GetDataTable.Copy

        ' Percent and update columns are removed, so the chart plots the mortality, culled and
        ' total counts alongside any other columns the table carries.
        dt.Columns.Remove("MalePercent")
        dt.Columns.Remove("FemalePercent")
        dt.Columns.Remove("TotalPercent")

        dt.Columns.Remove("MaleUpdate")
        dt.Columns.Remove("FemaleUpdate")
        dt.Columns.Remove("TotalUpdate")

        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 9, Nothing)
        m_objChart.Language = LangCollection
        ' The chart is built from this one snapshot. Rows added to the grid later are not
        ' reflected in it.
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        ' There is no Try here, so a missing column name or a chart failure propagates to the
        ' caller rather than returning False.
        Return True
    End Function

End Class
