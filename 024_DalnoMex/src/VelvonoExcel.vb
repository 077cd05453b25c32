' Writes the tables of a DataSet into a new .xlsx workbook with the Open XML SDK, and reads a
' workbook back into a DataSet of string columns. On export, CreateWorkbookFromDataSet builds the
' package skeleton through CreateWorkbook and adds one sheet per non-empty table through
' AddWorksheet. Every header and value then goes through SetStringCellValue, which registers the
' text in the shared string table and hands its index to SetCellValue for placement. On import,
' GetExcelAsDataSet names each table after its sheet, takes column names from row 1 via
' SetTheDataTableColumn, and fills rows from row 2 onward. Failures in the writer are logged
' through Utilities.WriteErrorToFile and reported as False, not thrown.
Imports System.IO
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml.Validation
''' <summary>
''' Every member is Shared, so the class holds no instance state; besides its methods, its only
''' member is the SaveRow event.
''' </summary>
Public Class VelvonoExcel
    ''' <summary>
    ''' Creates Excel WorkBook from dataset
    ''' </summary>
    Public Shared Function CreateWorkbookFromDataSet(fileName As String, InputDataset As DataSet) As Boolean
        Dim spreadsheet As SpreadsheetDocument
        Dim ws As Worksheet
        Dim CurrDataView As DataTable
        Dim rDB As cVelvonoDB

        ' The database folder is the workbook's folder with the "\EXCEL_Files" segment removed,
        ' e.g. Reports\EXCEL_Files\out.xlsx gives Reports.
        Dim RDBFolder As String = Replace(IO.Path.GetDirectoryName(fileName), "\EXCEL_Files", "")
        Dim dirInfo As New IO.DirectoryInfo(RDBFolder)
        Dim RDBName As String
        ' When several .RDB files are present, the last one the enumeration returns is the one
        ' opened.
        For Each file As IO.FileInfo In dirInfo.GetFiles("*.RDB")
            RDBName = file.Name
        Next

        rDB = New cVelvonoDB(RDBFolder, RDBName)
        Dim dtColumns = rDB.GetTable("TabelsColumnsLanguages")
        Dim dtGInfo = rDB.GetTable("HouseGeneralInfo")
        ' Entry ti of this comma list gives the sheet name, and field 1 of row ti of
        ' TabelsColumnsLanguages gives the header names, for dataset table ti, so all three must
        ' be in the same order.
        Dim SheetsName = dtGInfo.Rows(0).ItemArray(12).Split(",")

        ' Opens a document to write into; creates it if it's not there.
        If CreateWorkbook(fileName, spreadsheet) = False Then
            Return False
        End If

        ' The Finally below closes the package on every exit from this block, including the early
        ' Return False after AddSharedString fails.
        Try
        ' Adds an initial shared string.
        Try
            ' Seeds the shared string table, so this text sits at index 0 and data strings start
            ' at index 1.
            AddSharedString(spreadsheet, "Shared string", True)
        Catch ex As Exception
            Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbookFromDataSet", 0, 0, "Failed on AddSharedString:" & vbCrLf & ex.ToString, 0, False, "", False)

            Return False
        End Try

        For ti As Integer = 0 To InputDataset.Tables.Count - 1
            ' Works on a copy so that removing RecordIndex leaves the caller's DataSet unchanged;
            ' after removal, column ci must line up with entry ci of ColumnNames.
            CurrDataView = InputDataset.Tables(ti).Copy
            If CurrDataView.Columns.Contains("RecordIndex") Then
                CurrDataView.Columns.Remove("RecordIndex")
            End If
            Dim ColumnNames = dtColumns.Rows(ti).ItemArray(1).ToString.Split(",")
            Dim ColumnIndex As Integer = 0
            ' Tables with no rows get no sheet, yet later tables still take their names by their
            ' own position ti.
            If CurrDataView.Rows.Count > 0 Then
                ' Creates a WorksheetPart to which the DataTable will be written to.
                If AddWorksheet(spreadsheet, SheetsName(ti)) Then
                    ' AddWorksheet appends its Sheet, so the last Sheet is the one just added; its
                    ' relationship Id resolves to the new WorksheetPart.
                    Dim addedSheet As Sheet = spreadsheet.WorkbookPart.Workbook.Sheets.Elements(Of Sheet).Last()
                    ws = CType(spreadsheet.WorkbookPart.GetPartById(addedSheet.Id), WorksheetPart).Worksheet
                    If ws Is Nothing = False Then
                        ' Writes data to the WorksheetPart.
                        For ci As Integer = 0 To CurrDataView.Columns.Count - 1
                            Try
                                ' Headers go in row 1 and data starts at row 2; columns are
                                ' 1-based, so ci 0 becomes column A.
                                SetStringCellValue(spreadsheet, ws, ci + 1, 1, ColumnNames(ci), True)
                            Catch ex As Exception
                                Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbookFromDataSet", 0, 0, "Failed on SetStringCellValue (Set the column header):" & vbCrLf & ex.ToString, 0, False, "", False)
                            End Try
                        Next
                        For ri As Integer = 0 To CurrDataView.Rows.Count - 1
                            For ci As Integer = 0 To CurrDataView.Columns.Count - 1

                                Try
                                    ' Every value is stored as shared-string text; the cell object
                                    ' is converted to String implicitly, and a value that fails to
                                    ' convert or write is logged while the loop moves on.
                                    SetStringCellValue(spreadsheet, ws, ci + 1, ri + 2, CurrDataView.Rows(ri)(ci), True)
                                Catch ex As Exception
                                    Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbookFromDataSet", 0, 0, "Failed on SetStringCellValue (Set the cell value):" & vbCrLf & ex.ToString, 0, False, "", False)
                                End Try
                            Next
                            ' Raised once per written data row, so handlers can follow progress.
                            RaiseEvent SaveRow()
                        Next
                        ws.Save()
                    End If

                End If
            End If
        Next
        Finally
            ' Closing here ends use of the document; with autoSave off, only parts saved
            ' explicitly before this carry their content.
            spreadsheet.Close()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Builds an empty workbook package in this order: workbook, shared string table, empty Sheets
    ''' list and empty stylesheet. It returns the open document through spreadsheet; the caller owns
    ''' it and must Close it. False means a step failed and was logged.
    ''' </summary>
    Public Shared Function CreateWorkbook(fileName As String, ByRef spreadsheet As SpreadsheetDocument) As Boolean
        Dim sstp As SharedStringTablePart
        Dim workbookStylesPart As WorkbookStylesPart
        Try
            ' Opens a document to write into; creates it if it's not there.
            Try
                ' autoSave is False, so part contents are written only where Save is called on
                ' their root element, which is why each step below saves.
                spreadsheet = SpreadsheetDocument.Create(fileName, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook, False)
            Catch ex As Exception
                Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbook", 0, 0, "DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Create Failed to create spreadSheet:" & vbCrLf & ex.ToString, 0, False, "", False)

                Return False
            End Try
            Try
                ' Adds a WorkbookPart to the document.
                spreadsheet.AddWorkbookPart()
                spreadsheet.WorkbookPart.Workbook = New Workbook
                spreadsheet.WorkbookPart.Workbook.Save()
            Catch ex As Exception
                Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbook", 0, 0, "Failed to create Workbook:" & vbCrLf & ex.ToString, 0, False, "", False)
                Return False

            End Try
            Try
                ' Adds a SharedStringTablePart to the WorkbookPart.

                sstp = spreadsheet.WorkbookPart.AddNewPart(Of SharedStringTablePart)()
                sstp.SharedStringTable = New SharedStringTable
                sstp.SharedStringTable.Save()
            Catch ex As Exception
                Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbook", 0, 0, "Failed to create Shared string table:" & vbCrLf & ex.ToString, 0, False, "", False)
                Return False

            End Try

            ' Inserts the Sheets collection that will contain 
            ' the Sheets of the workbook.

            Try
                ' AddWorksheet and CreateWorkbookFromDataSet rely on this Sheets element existing.
                spreadsheet.WorkbookPart.Workbook.Sheets = New Sheets
                spreadsheet.WorkbookPart.Workbook.Save()
            Catch ex As Exception
                Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbook", 0, 0, "Failed to create  Sheets collection:" & vbCrLf & ex.ToString, 0, False, "", False)
                Return False
            End Try
            ' Adds a WorkbookStylesPart to the WorkbookPart.
            Try
                workbookStylesPart = _
                spreadsheet.WorkbookPart.AddNewPart(Of WorkbookStylesPart)()
                workbookStylesPart.Stylesheet = New Stylesheet
                workbookStylesPart.Stylesheet.Save()
            Catch ex As Exception
                Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbook", 0, 0, "Failed to create  Sheets Style:" & vbCrLf & ex.ToString, 0, False, "", False)
                Return False
            End Try
        Catch ex As Exception
            Utilities.WriteErrorToFile("VelvonoEXCEL", "CreateWorkbook", 0, 0, "General failure:" & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Creates an empty worksheet part and registers it in the workbook's Sheets list under name; a
    ''' duplicate name is not checked.
    ''' </summary>
    Public Shared Function AddWorksheet(spreadsheet As SpreadsheetDocument, name As String) As Boolean
        Dim sheets As Sheets
        Dim sheet As Sheet
        Dim worksheetPart As WorksheetPart
        Try
            ' Get the sheets object - it contains all Sheets in the Excel Worbook
            sheets = spreadsheet.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()
        Catch ex As Exception
            Utilities.WriteErrorToFile("VelvonoEXCEL", "AddWorksheet", 0, 0, "Failed getting sheet:" & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try
        Try
            ' Add a WorksheetPart to the WorkbookPart.
            worksheetPart = spreadsheet.WorkbookPart.AddNewPart(Of WorksheetPart)()
            worksheetPart.Worksheet = New Worksheet(New SheetData())
            worksheetPart.Worksheet.Save()
        Catch ex As Exception
            Utilities.WriteErrorToFile("VelvonoEXCEL", "AddWorksheet", 0, 0, "Failed to create Worksheet:" & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try
        Try

            ' Append a new worksheet and associate it with the workbook.
            sheet = New Sheet()
            ' The Sheet links to its part by relationship Id, which GetPartById later resolves.
            sheet.Id = spreadsheet.WorkbookPart.GetIdOfPart(worksheetPart)

            ' SheetId is one more than the number of sheets already listed: the first sheet gets
            ' 1, the third gets 3.
            sheet.SheetId = spreadsheet.WorkbookPart.Workbook.Sheets.Count + 1
            sheet.Name = name
            sheets.Append(sheet)
            spreadsheet.WorkbookPart.Workbook.Save()
        Catch ex As Exception
            Utilities.WriteErrorToFile("VelvonoEXCEL", "AddWorksheet", 0, 0, "Failed to create sheet:" & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes text to a cell either as a shared-string index or as an inline string. With sharing,
    ''' the text is added if absent and then looked up again for its position: if the table holds
    ''' "Shared string" and "Name", writing "Name" stores "1" with type SharedString.
    ''' </summary>
    Public Shared Function SetStringCellValue(spreadsheet As SpreadsheetDocument, worksheet As Worksheet, columnIndex As UInt32, rowIndex As UInt32, stringValue As String, useSharedString As Boolean, Optional save As Boolean = True) As Boolean
        Dim value As String = stringValue
        Dim datatype As CellValues
        If useSharedString Then
            If IndexOfSharedString(spreadsheet, stringValue) = -1 Then
                AddSharedString(spreadsheet, stringValue)
            End If
            value = IndexOfSharedString(spreadsheet, stringValue).ToString()
            datatype = CellValues.SharedString
        Else
            datatype = CellValues.String
        End If
        Return SetCellValue(spreadsheet, worksheet, columnIndex, rowIndex, datatype, value, Nothing, save)
    End Function
    ''' <summary>
    ''' Scans the table in order and returns the zero-based position of the first item whose text
    ''' matches exactly, case included, or -1; the cost grows with the table on every call.
    ''' </summary>
    Public Shared Function IndexOfSharedString(spreadsheet As SpreadsheetDocument, stringItem As String) As Integer
        ' Get SharedStringTablePart And set reference To SharedStringTable
        Dim sharedStringTable As SharedStringTable = spreadsheet.WorkbookPart.SharedStringTablePart.SharedStringTable
        Dim found As Boolean = False
        Dim index As Integer = 0
        For Each item In sharedStringTable.Elements(Of SharedStringItem)
            If item.InnerText = stringItem Then
                found = True
                Exit For
            End If
            index += 1
        Next
        If Not found Then
            Return -1
        Else
            Return index
        End If
    End Function
    ''' <summary>
    ''' Adds each string without saving and saves the table once at the end; duplicates are skipped
    ''' by AddSharedString.
    ''' </summary>
    Public Shared Function AddSharedStrings(spreadsheet As SpreadsheetDocument, stringList As List(Of String)) As Boolean
        For Each item In stringList
            AddSharedString(spreadsheet, item, False)
        Next
        spreadsheet.WorkbookPart.SharedStringTablePart.SharedStringTable.Save()
        Return True
    End Function
    ''' <summary>
    ''' Appends stringItem only when no item already has that text, keeping each text once so
    ''' IndexOfSharedString yields a unique position; returns True in every case.
    ''' </summary>
    Public Shared Function AddSharedString(spreadsheet As SpreadsheetDocument, stringItem As String, Optional save As Boolean = True) As Boolean
        ' Get SharedStringTablePart And set reference To SharedStringTable
        Dim sharedStringTable As SharedStringTable = spreadsheet.WorkbookPart.SharedStringTablePart.SharedStringTable

        ' Get all 'stringItem'-SharedStringItems And count them 
        Dim count As Integer = sharedStringTable.Elements(Of SharedStringItem)().Where(Function(item) item.InnerText = stringItem).Select(Function(item) item).Count()
        If count = 0 Then
            ' If 'stringItem' doesn't exist, create And append New SharedStringItem to SharedStringTable
            sharedStringTable.AppendChild(New SharedStringItem(New Text(stringItem)))
            If save Then sharedStringTable.Save()
        End If
        Return True

    End Function
    ''' <summary>
    ''' columnIndex and rowIndex start at 1; CInt(rowIndex - 1) on a zero UInt32 would overflow.
    ''' </summary>
    Private Shared Function SetCellValue(spreadsheet As SpreadsheetDocument, worksheet As Worksheet, columnIndex As UInt32, rowIndex As UInt32, valueType As CellValues, value As String, styleIndex As UInt32?, Optional save As Boolean = True) As Boolean

        ' Finds or creates the row and the cell at the given address,
        ' inserting new rows, cells and columns after their nearest predecessor.

        Dim sheetData As SheetData = worksheet.GetFirstChild(Of SheetData)()
        Dim refRow As Row
        Dim prevRow As Row = Nothing
        Dim newCell As Cell
        Dim refCell As Cell = Nothing
        Dim refColumn As Columns
        Dim prevColumn As Column = Nothing
        Dim refIndex As Integer

        ' Column 3 and row 5 give "C5"; existing cells are matched by this text.
        Dim cellAddress As String = ColumnNameFromIndex(columnIndex) & rowIndex

        ' If the worksheet contains a row with rowIndex, use it, else create the missing row
        ' after the nearest preceding row.
        Dim foundRows = sheetData.Elements(Of Row).Where(Function(item) item.RowIndex.Value = rowIndex).Select(Function(item) item)
        If foundRows.Count <> 0 Then
            refRow = foundRows.First
        Else
            refRow = New Row() With {.RowIndex = rowIndex}
            ' The query captures refIndex and runs lazily, so each FirstOrDefault in the loop
            ' re-evaluates it with the current refIndex, searching down from rowIndex - 1 for the
            ' nearest existing row.
            Dim prevRows = sheetData.Elements(Of Row).Where(Function(item) item.RowIndex.Value = refIndex).Select(Function(item) item)
            For refIndex = CInt(rowIndex - 1) To 1 Step -1
                prevRow = prevRows.FirstOrDefault
                If prevRow IsNot Nothing Then
                    Exit For
                End If
            Next
            ' With no lower row, prevRow is Nothing and InsertAfter puts the row first, keeping
            ' rows ascending; e.g. row 5 added when rows 2 and 7 exist lands after row 2.
            sheetData.InsertAfter(refRow, prevRow)
        End If

        ' If the row already has the cell, use it, else create the missing cell
        ' after the nearest preceding cell.
        Dim foundCells = refRow.Elements(Of Cell).Where(Function(item) item.CellReference.Value = cellAddress).Select(Function(item) item)
        If foundCells.Count > 0 Then
            newCell = foundCells.First
        Else
            ' Same lazy search over this row's cells by letter: for column 4 it tries C, B, then
            ' A, and inserts at the start when none exists.
            Dim prevCells = refRow.Elements(Of Cell).Where(Function(item) item.CellReference.Value = ColumnNameFromIndex(CUInt(refIndex)) & rowIndex)
            For refIndex = CInt(columnIndex - 1) To 1 Step -1
                refCell = prevCells.FirstOrDefault
                If refCell IsNot Nothing Then
                    Exit For
                End If
            Next
            newCell = New Cell() With {.CellReference = cellAddress}
            refRow.InsertAfter(newCell, refCell)
        End If

        ' Columns with custom width
        refColumn = worksheet.Elements(Of Columns).FirstOrDefault
        If refColumn Is Nothing Then
            refColumn = worksheet.InsertAt(New Columns(), 0)
        End If
        Dim foundColumns = refColumn.Elements(Of Column).Where(Function(item) item.Min.Value = columnIndex).Select(Function(item) item)
        If foundColumns.Count = 0 Then
            Dim prevColumns = refColumn.Elements(Of Column).Where(Function(item) item.Min.Value = refIndex).Select(Function(item) item)
            For refIndex = CInt(columnIndex - 1) To 1 Step -1
                prevColumn = prevColumns.FirstOrDefault
                If prevColumn IsNot Nothing Then
                    Exit For
                End If
            Next
            ' Each written column gets one Column entry spanning only itself, width 9, placed
            ' after the nearest lower entry to keep ascending order; existing entries are left
            ' untouched.
            refColumn.InsertAfter(New Column() With {.Min = columnIndex, .Max = columnIndex, .CustomWidth = True, .Width = 9}, prevColumn)
        End If

        ' Set the value Of cell
        newCell.CellValue = New CellValue(value)

        If styleIndex IsNot Nothing Then
            newCell.StyleIndex = CUInt(styleIndex)
        End If


        ' Set the data type, If it Is Not a date
        If valueType <> CellValues.Date Then
            newCell.DataType = New EnumValue(Of CellValues)(valueType)
        End If

        ' Saving on each call keeps the package current without autoSave, but it rewrites the
        ' whole sheet for every cell.
        If save Then worksheet.Save()
        Return True

    End Function
    ''' <summary>
    ''' Bijective base-26 conversion: 28 gives remainder 1 ("B"), then (28-1)/26 is about 1.04,
    ''' stored as 1, giving "A", so "AB"; 52 gives "AZ"; 0 gives an empty string.
    ''' </summary>
    Public Shared Function ColumnNameFromIndex(columnIndex As UInt32) As String
        Dim remainder As UInt32
        Dim columnName As String = ""
        While columnIndex > 0
            remainder = (columnIndex - 1) Mod 26
            columnName = Convert.ToChar(65 + remainder).ToString() + columnName
            ' The division is floating point, but columnIndex - remainder is always 26k + 1, so
            ' the quotient is k + 1/26 and rounds to k on assignment.
            columnIndex = (columnIndex - remainder) / 26
        End While
        Return columnName
    End Function
    ''' <summary>
    ''' Shared event raised after each data row written by CreateWorkbookFromDataSet.
    ''' </summary>
    Public Shared Event SaveRow()
    ''' <summary>
    ''' Reads every worksheet into a DataTable named after its sheet, with all values as strings,
    ''' and appends it to dsExcelContent, creating that DataSet when it is Nothing. Returns False if
    ''' a row would need a column past ZZ, keeping the tables added so far.
    ''' </summary>
    Public Shared Function GetExcelAsDataSet(ExcelFileName As String, ByRef dsExcelContent As DataSet) As Boolean
        Dim maxColumns As Integer = 10
        Dim ExcelColums As String() = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
        Dim CellValue As String
        If dsExcelContent Is Nothing Then
            dsExcelContent = New DataSet
        End If
        Using spreadsheet = SpreadsheetDocument.Open(ExcelFileName, False)
            Dim workbookPart As WorkbookPart = spreadsheet.WorkbookPart
            Dim worksheetPart As WorksheetPart
            Dim stringTablePart As SharedStringTablePart = workbookPart.SharedStringTablePart
            Dim sheetName As String
            Dim sheetIndex As Integer = 0
            Dim dtExcelContent As DataTable
            For sheetIndex = 0 To workbookPart.WorksheetParts.Count - 1
                worksheetPart = workbookPart.WorksheetParts(sheetIndex)
                ' The sheet name is taken by position; its Sheet is then found by that name and
                ' its part is resolved through the relationship Id, replacing the part picked by
                ' position.
                sheetName = workbookPart.Workbook.Descendants(Of Sheet).ElementAt(sheetIndex).Name
                Dim theSheet As Sheet = workbookPart.Workbook.Descendants(Of Sheet) _
                    .Where(Function(s) s.Name = sheetName).SingleOrDefault

                worksheetPart = workbookPart.GetPartById(theSheet.Id)

                If worksheetPart Is Nothing = False Then

                    dtExcelContent = New Data.DataTable
                    dtExcelContent.TableName = sheetName

                    Dim rwEnd As Row = worksheetPart.Worksheet.Descendants(Of Row).LastOrDefault
                    Dim rwStart As Row = worksheetPart.Worksheet.Descendants(Of Row).FirstOrDefault

                    'The first row is the titles
                    Dim ColumnIndex As Integer = 0
                    Dim TrueColumnIndex As Integer = 0
                    Dim ColumnExcelIndex As Integer = 0
                    Dim ColumnNames(maxColumns - 1) As String
                    Dim ColumnLetter As String = ""
                    ' Columns come from row 1; each data row is read for exactly as many columns
                    ' as headers were found.
                    SetTheDataTableColumn(worksheetPart, stringTablePart, dtExcelContent, ExcelColums)
                    If rwEnd Is Nothing = False Then

                        ' Rows are looked up by RowIndex from 2 to the last row's index; indices
                        ' with no Row element are skipped, not added as blank rows.
                        For irRow As UInt32 = 2 To rwEnd.RowIndex
                            Dim rwNew As DataRow = dtExcelContent.NewRow
                            Dim theRow = worksheetPart.Worksheet.Descendants(Of Row).Where(Function(r) irRow = r.RowIndex.Value).FirstOrDefault
                            If theRow Is Nothing Then
                                Continue For
                            End If
                            For irCol As Integer = 0 To dtExcelContent.Columns.Count - 1

                                ColumnLetter = ""
                                ' Two-letter names use ColumnIndex for the first letter and
                                ' TrueColumnIndex for the second: irCol 26 gives AA, 51 gives AZ,
                                ' and 52 advances to BA. Both counters reset after each row.
                                If irCol > ExcelColums.Count - 1 Then 'If the index goes over 26 then an extra identifier needs to set the excel column letter .Example.  AZ1, instead of just A1 .
                                    If TrueColumnIndex <= ExcelColums.Count - 1 Then
                                        ColumnLetter = ExcelColums(ColumnIndex).ToString & ExcelColums(TrueColumnIndex)
                                        TrueColumnIndex += 1
                                    ElseIf TrueColumnIndex > ExcelColums.Count - 1 Then
                                        If ColumnIndex >= ExcelColums.Count - 1 Then
                                            Return False
                                        End If
                                        ColumnIndex += 1
                                        TrueColumnIndex = 0
                                        ColumnLetter = ExcelColums(ColumnIndex).ToString & ExcelColums(TrueColumnIndex)
                                        TrueColumnIndex += 1
                                    End If
                                Else
                                    ColumnLetter = ExcelColums(irCol)
                                End If
                                Try
                                    ' Shared-string cells resolve through the table, other cells
                                    ' return their stored text, a missing cell returns an empty
                                    ' string, and any failure also yields an empty string.
                                    CellValue = GetCellValue(theRow, ColumnLetter, irRow, stringTablePart.SharedStringTable)
                                Catch ex As Exception
                                    CellValue = ""
                                End Try
                                rwNew(irCol) = CellValue

                            Next
                            ColumnIndex = 0
                            TrueColumnIndex = 0
                            dtExcelContent.Rows.Add(rwNew)
                        Next
                    End If
                    dsExcelContent.Tables.Add(dtExcelContent)
                End If

            Next
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Adds the DataTable columns from the titles in the first row of the worksheet
    ''' </summary>
    Private Shared Sub SetTheDataTableColumn(worksheetPart As WorksheetPart, stringTablePart As SharedStringTablePart, ByRef dt As DataTable, ExcelColums As String())
        If dt Is Nothing Then
            dt = New DataTable
        End If
        Dim theRow As Row
        Dim ColumnIndex As Integer = 0
        Dim TrueColumnIndex As Integer = 0
        Dim ColumnExcelIndex As UInteger
        Dim ExitWhile As Boolean = True
        Dim CellValue As String = ""
        theRow = worksheetPart.Worksheet.Descendants(Of Row).Where(Function(r) 1 = r.RowIndex.Value).FirstOrDefault
        While ExitWhile
            ' Lets the Windows Forms message loop process pending messages while headers are read.
            Application.DoEvents()
            Dim ColumnLetter As String = ""
            ' Same letter scheme as in GetExcelAsDataSet; past ZZ, ColumnLetter stays empty, no
            ' cell matches, and the loop ends.
            If ColumnExcelIndex > ExcelColums.Count - 1 Then 'If the index goes over 26 then an extra identifier needs to set the excel column letter .Example.  AZ1, instead of just A1 .
                If TrueColumnIndex <= ExcelColums.Count - 1 Then
                    ColumnLetter = ExcelColums(ColumnIndex).ToString & ExcelColums(TrueColumnIndex)
                    TrueColumnIndex += 1
                ElseIf TrueColumnIndex > ExcelColums.Count - 1 Then
                    If ColumnIndex >= ExcelColums.Count - 1 Then
                        ExitWhile = False
                    Else
                        ColumnIndex += 1
                        TrueColumnIndex = 0
                        ColumnLetter = ExcelColums(ColumnIndex).ToString & ExcelColums(TrueColumnIndex)
                        TrueColumnIndex += 1
                    End If
                End If
            Else
                ColumnLetter = ExcelColums(ColumnExcelIndex)
            End If

            Try
                CellValue = GetCellValue(theRow, ColumnLetter, 1, stringTablePart.SharedStringTable)
            Catch ex As Exception
                ExitWhile = False
                CellValue = ""
            End Try

            If CellValue <> "" Then
                Try
                    ' A repeated header text makes Add throw, so an auto-named column is added
                    ' instead and later positions still line up.
                    dt.Columns.Add(CellValue)
                Catch ex As Exception
                    dt.Columns.Add()
                End Try
                ColumnExcelIndex += 1
            Else
                ExitWhile = False
            End If
        End While
    End Sub
    ''' <summary>
    ''' Returns the cell value from a excel
    ''' </summary>
    Private Shared Function GetCellValue(row As Row, colName As String, rowIndex As UInteger, sharedStringTable As SharedStringTable) As String
        ' Select the values of the cells of that row at the address colName and rowIndex
        Dim values = row.Descendants(Of Cell).Where(Function(c) c.CellValue IsNot Nothing AndAlso c.CellReference.Value.Equals(colName & rowIndex.ToString, StringComparison.OrdinalIgnoreCase)).Select(Function(c) If(c.DataType IsNot Nothing AndAlso c.DataType.HasValue AndAlso (c.DataType.Value = CellValues.SharedString), sharedStringTable.ChildElements(Integer.Parse(c.CellValue.InnerText)).InnerText, c.CellValue.InnerText))

        ' If there is a value, then return the value else return string.empty 
        If values.Count = 0 Then Return "" Else Return values.First()
    End Function

 
End Class
