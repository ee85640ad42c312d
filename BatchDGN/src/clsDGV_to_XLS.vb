Imports System.Data.Odbc
Public Class clsDGV_to_XLS

    ''' <summary>
    ''' Raised with "Row: n of m" for each row, and with an empty string when the export ends.
    ''' </summary>
    Public Event clsDGV_to_XLS_Event(ByVal Text As String)

    ''' <summary>
    ''' Builds an .xls holding only title rows through Excel, then saves and closes it. It fills the
    ''' rows with ODBC inserts and reopens the file in Excel to bold and shade the titles.
    ''' </summary>
    Public Sub WriteDataGridViewToXLS_ODBC(ByRef dgv As System.Windows.Forms.DataGridView, Optional ByVal sColumnTitles() As String = Nothing)

        Dim iSheets As Integer
        Dim XLApp As Base.clsExcel


        '------------where to throw the file?
        Dim d As New SaveFileDialog
        d.Filter = "xls files (*.xls)|*.xls|All files (*.*)|*.*"
        d.FilterIndex = 2
        d.RestoreDirectory = True

        Dim dlgResult As DialogResult = d.ShowDialog()
        If dlgResult = DialogResult.OK Then

            If Len(d.FileName) < 1 Then Exit Sub
            ' The filter defaults to "All files", so a name typed without .xls gets the extension
            ' added here. The check ignores case.
            If IO.Path.GetExtension(d.FileName).ToLower <> ".xls" Then d.FileName = d.FileName & ".xls"

            XLApp = New Base.clsExcel

            If (XLApp.ConnectToExcel(True, True, False, True) <> 1) Then
                If XLApp.StartExcel(True, True, False) = False Then
                    MsgBox("Cannot start Excel!")
                    Exit Sub
                End If
            End If
            If XLApp.AddWorkbook = False Then
                MsgBox("Cannot create new Excel file!")
                Exit Sub
            End If

            'now we have the XLApp object, create as many workbooks as we need
            'max lines = 65536
            iSheets = CInt(Int(dgv.Rows.Count - 1) / 65000) + 1
            ' With an empty grid the quotient is -1/65000, which CInt rounds to 0, so one sheet is
            ' still created.
            If iSheets < 1 Then iSheets = 1

            ' Default titles are the header texts, in column order, so their cells are found by index.
            Dim bTitlesFromHeaders As Boolean = sColumnTitles Is Nothing
            If sColumnTitles Is Nothing Then
                'get the dgv col headertext in the same order
                ReDim Preserve sColumnTitles(0)
                Dim iColText As Integer = 0
                For Each cl As DataGridViewColumn In dgv.Columns
                    iColText += 1
                    ' Slot 0 from the ReDim above takes the first header, and each later column
                    ' grows the array by one.
                    If iColText > 1 Then ReDim Preserve sColumnTitles(UBound(sColumnTitles) + 1)
                    sColumnTitles(UBound(sColumnTitles)) = cl.HeaderText
                Next
            End If

            'Create a ODBC connection to the Excel file in memory

            Dim CreateSQL As String = ""
            ' Brackets let header text with spaces or symbols serve as column names. For titles A
            ' and B the list becomes "[A],[B]" once the trailing comma is cut.
            For i As Integer = 0 To UBound(sColumnTitles)
                CreateSQL = CreateSQL & "[" & sColumnTitles(i) & "],"
            Next
            CreateSQL = Mid(CreateSQL, 1, Len(CreateSQL) - 1)

            For i As Integer = iSheets To 1 Step -1
                'add a sheet
                XLApp.AddSheet(CStr(i))
                If sColumnTitles Is Nothing Then
                    'create the columns firstline bold
                    Dim iColText As Integer = 0
                    For Each cl As DataGridViewColumn In dgv.Columns
                        iColText += 1
                        XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, iColText) = cl.HeaderText
                    Next
                Else
                    For ii As Integer = 0 To UBound(sColumnTitles)
                        XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, ii + 1) = sColumnTitles(ii)

                    Next
                End If
            Next
            ' The workbook has to be saved and closed before the ODBC driver opens the file,
            ' because the inserts go to the file on disk.
            If (XLApp.SaveAs(d.FileName) = False) Then Exit Sub
            XLApp.CloseWorkbook(False)
            XLApp = Nothing
            ' Collecting here releases the COM wrappers held by the dropped Excel object before
            ' the file is opened through ODBC.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            '---------------------------
            Dim sDBq As String = d.FileName
            Dim sUID As String = "UID=;"
            Dim sPWD As String = "PWD=;"
            Dim sDriver As String = "DRIVER={Microsoft Excel Driver (*.xls)};"
            Dim sDriverId As String = "DriverId=790;"
            Dim sReadOnly As String = "ReadOnly=FALSE;"
            sDBq = "DBQ=" & sDBq

            Dim cn As OdbcConnection = New OdbcConnection

            cn.ConnectionString = "Provider=MSDASQL.1;" & sUID & sPWD & sDriver & sDriverId & sReadOnly & sDBq

            Dim insertSQL As String
            Dim RecordsCount As Integer = 0
            Dim CurrentRowNo As Integer = 1
            Dim CurrentSheetNo As String
            Dim sInsertValues As String = ""
            Try
                Dim cmd As New OdbcCommand
                cn.Open()

                For Each dgr As DataGridViewRow In dgv.Rows
                    RecordsCount += 1 'number of lines done in total so far, excluding the title!
                    CurrentRowNo += 1
                    Application.DoEvents()
                    ' Exit Sub skips the bolding and the final message, but Finally still closes
                    ' the connection.
                    If Form1.btnExit.Text = "Exit" Then Exit Sub
                    RaiseEvent clsDGV_to_XLS_Event("Row: " & RecordsCount.ToString & " of " & dgv.Rows.Count.ToString)
                    ' Rows go to sheet Ceiling(CurrentRowNo / 65000), as the sheets were counted
                    ' above. The first data row has CurrentRowNo 2 and goes to sheet "1", and
                    ' CurrentRowNo 65001 goes to sheet "2".
                    CurrentSheetNo = CInt(Math.Ceiling(CurrentRowNo / 65000)).ToString
                    sInsertValues = String.Empty
                    ' The command is reused for every row, so the previous row's parameters must
                    ' be dropped first.
                    cmd.Parameters.Clear()
                    Try
                        If dgr Is Nothing Then Stop
                        For ii As Integer = 0 To UBound(sColumnTitles)
                            ' OdbcCommand binds "?" placeholders by position, so parameters must
                            ' be added in column order. The "p" names play no part in binding.
                            sInsertValues = sInsertValues & "?,"
                            ' Given titles must match grid column names. A mismatch throws, and the
                            ' catch below logs it and skips the whole row.
                            Dim oCell As DataGridViewCell = If(bTitlesFromHeaders, dgr.Cells(ii), dgr.Cells(sColumnTitles(ii)))
                            If oCell.Value Is Nothing Then
                                cmd.Parameters.AddWithValue("p" & ii.ToString, String.Empty)
                            Else
                                cmd.Parameters.AddWithValue("p" & ii.ToString, oCell.Value.ToString)
                            End If
                        Next
                        sInsertValues = Mid(sInsertValues, 1, Len(sInsertValues) - 1)

                        ' For sheet "2" and titles A and B this gives INSERT INTO [2$] ([A],[B])
                        ' VALUES (?,?). The $ suffix addresses a worksheet, and its header row
                        ' supplies the column names.
                        insertSQL = "INSERT INTO [TABLE_NAME$] (COLUMNS) VALUES (" & sInsertValues & ")"
                        insertSQL = Replace(insertSQL, "TABLE_NAME", CurrentSheetNo)
                        insertSQL = Replace(insertSQL, "COLUMNS", CreateSQL)

                        cmd.CommandText = insertSQL
                        cmd.Connection = cn
                        ' A failing insert only skips this row, and the loop carries on.
                        cmd.ExecuteNonQuery()

                    Catch ex As Exception
                        Base.clsError.FormatErrorText(ex, insertSQL)
                    End Try


                Next
                cn.Close()
                RaiseEvent clsDGV_to_XLS_Event("")
                ' The file is opened in Excel and then reattached below so the header rows can be
                ' formatted.
                Process.Start(d.FileName)

                XLApp = New Base.clsExcel
                If (XLApp.ConnectToExcel(True, True, False, True) <> 1) Then
                    If XLApp.StartExcel(True, True, False) = False Then
                        MsgBox("Cannot start Excel!")
                        Exit Sub
                    End If
                End If

                'bold the top row.
                For i As Integer = iSheets To 1 Step -1
                    For ii As Integer = 0 To UBound(sColumnTitles)
                        XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, ii + 1).Font.Bold = True
                        XLApp.ColorInterior(1, (ii + 1).ToString, 15)
                    Next
                Next


                MsgBox("Finished exporting to Excel.")

            Catch ex As Exception
                Base.clsError.FormatErrorText(ex, "")

            Finally
                ' This runs on every exit path, including the user exit inside the loop. Closing
                ' an already closed connection does no harm.
                cn.Close()
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Writes every cell through Excel COM into a new workbook, with one sheet per 64,999 rows, and
    ''' leaves Excel visible.
    ''' </summary>
    Public Sub WriteDataGridViewToXLS_COM(ByRef dgv As System.Windows.Forms.DataGridView, Optional ByVal sColumnTitles() As String = Nothing)
        Dim XLApp As New Base.clsExcel
        Dim iExcelFound As Integer
        Dim iSheets As Integer


        'This method writes data to excel from a datagridview
        'first find out if excel is open, only open one instance of excel
        iExcelFound = XLApp.IsProcessRunning("excel")
        ' A running Excel is reused with a new workbook; otherwise a new instance is started.
        If iExcelFound > 0 Then
            If (XLApp.ConnectToExcel(True, True, False, True) < 1) Then
                MsgBox("Cannot connect to Excel!")
                Exit Sub
            Else
                XLApp.AddWorkbook()
            End If
        ElseIf iExcelFound = 0 Then
            System.Windows.Forms.Application.DoEvents()
            If (XLApp.StartExcel(True, True, False) = False) Then
                MsgBox("Cannot connect to Excel!")
                Exit Sub
            End If
        End If

        'note: os_child_idle, dont call sleep, use Application.DoEvents()

        'now we have the XLApp object, create as many workbooks as we need
        'max lines = 65536
        iSheets = CInt(Int((dgv.Rows.Count) / 65000)) + 1
        If iSheets < 1 Then iSheets = 1


        If sColumnTitles Is Nothing Then
            For i As Integer = iSheets To 1 Step -1
                'add a sheet
                XLApp.AddSheet(CStr(i))
                ' Resetting to one slot on each sheet pass rebuilds the titles from scratch, so
                ' they are not repeated once per sheet.
                ReDim Preserve sColumnTitles(0)


                'get the dgv col headertext in the same order
                Dim iColText As Integer = 0
                For Each cl As DataGridViewColumn In dgv.Columns
                    iColText += 1
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, iColText) = cl.HeaderText
                    'bold the top row and color the cell
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, iColText).Font.Bold = True
                    XLApp.ColorInterior(1, iColText.ToString, 15)

                    If iColText > 1 Then ReDim Preserve sColumnTitles(UBound(sColumnTitles) + 1)
                    ' The header shows the header text; the cells are found by the column name.
                    sColumnTitles(UBound(sColumnTitles)) = cl.Name
                Next
            Next
        Else
            For i As Integer = iSheets To 1 Step -1
                'add a sheet
                XLApp.AddSheet(CStr(i))
                For ii As Integer = 0 To UBound(sColumnTitles)
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, ii + 1) = sColumnTitles(ii)
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, ii + 1).Font.Bold = True
                    XLApp.ColorInterior(1, (ii + 1).ToString, 15)
                Next
            Next
        End If

        Dim sheetno As Integer = 1
        ' The count starts at 1 and is shown minus 1, so progress reads from "Row: 1".
        Dim RecordsCount As Integer = 1
        Dim linecount As Integer = 1

        For Each dgr As DataGridViewRow In dgv.Rows

            ' Row 1 of each sheet holds the titles. Data fills rows 2 to 65000 (64,999 rows) and
            ' then moves to the next sheet, so 130,000 rows land as 64,999, 64,999 and 2.
            If linecount Mod 65000 = 0 Then
                linecount = 1
                sheetno += 1
            End If

            RecordsCount += 1
            linecount += 1
            System.Windows.Forms.Application.DoEvents()
            ' Exit For still shows Excel, releases it and reports completion with the rows written
            ' so far.
            If Form1.btnExit.Text = "Exit" Then Exit For
            RaiseEvent clsDGV_to_XLS_Event("Row: " & (RecordsCount - 1).ToString & " of " & dgv.Rows.Count.ToString)
            Try
                For ii As Integer = 0 To UBound(sColumnTitles)

                    ' A cell whose Value is Nothing or DBNull is written empty.
                    XLApp.MyWorkBook.Sheets(CStr(sheetno)).Cells(linecount, ii + 1) = dgr.Cells(sColumnTitles(ii)).Value & ""
                Next
            Catch ex As Exception
                'nada
            End Try
        Next

        RaiseEvent clsDGV_to_XLS_Event("")

        XLApp.ExcelApp.Visible = True

        XLApp.Dispose()
        XLApp = Nothing

        MsgBox("Finished exporting to Excel.")

    End Sub

    ''' <summary>
    ''' This works like the overload above and also adds hyperlinks on columns iLinkOnColumn1 and
    ''' iLinkOnColumn2. Both are zero-based indexes into sColumnTitles, and an index outside that
    ''' range adds no link.
    ''' </summary>
    Public Sub WriteDataGridViewToXLS_COM(ByRef dgv As System.Windows.Forms.DataGridView, ByVal iLinkOnColumn1 As Integer, ByVal iLinkOnColumn2 As Integer, Optional ByVal sColumnTitles() As String = Nothing)
        Dim XLApp As New Base.clsExcel
        Dim iExcelFound As Integer
        Dim iSheets As Integer


        'This method writes data to excel from a datagridview
        'first find out if excel is open, only open one instance of excel
        iExcelFound = XLApp.IsProcessRunning("excel")
        ' More than one running Excel aborts the export. Exactly one is reused with a new
        ' workbook, and none starts a new instance.
        If iExcelFound > 1 Then
            MsgBox("You have multiple Excel sessions open!" & vbCrLf & "Please close the extra Excel sessions and try again!")
            Exit Sub
        End If
        If iExcelFound = 1 Then
            If (XLApp.ConnectToExcel(True, True, False, True) <> 1) Then
                MsgBox("Cannot connect to Excel!")
                Exit Sub
            Else
                XLApp.AddWorkbook()
            End If
        ElseIf iExcelFound = 0 Then
            System.Windows.Forms.Application.DoEvents()
            If (XLApp.StartExcel(True, True, False) = False) Then
                MsgBox("Cannot connect to Excel!")
                Exit Sub
            End If
        End If

        'note: os_child_idle, dont call sleep, use Application.DoEvents()

        'now we have the XLApp object, create as many workbooks as we need
        'max lines = 65536
        iSheets = CInt(Int((dgv.Rows.Count) / 65000)) + 1
        If iSheets < 1 Then iSheets = 1


        If sColumnTitles Is Nothing Then
            For i As Integer = iSheets To 1 Step -1
                'add a sheet
                XLApp.AddSheet(CStr(i))
                ReDim Preserve sColumnTitles(0)


                'get the dgv col headertext in the same order
                Dim iColText As Integer = 0
                For Each cl As DataGridViewColumn In dgv.Columns
                    iColText += 1
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, iColText) = cl.HeaderText
                    'bold the top row and color the cell
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, iColText).Font.Bold = True
                    XLApp.ColorInterior(1, iColText.ToString, 15)

                    If iColText > 1 Then ReDim Preserve sColumnTitles(UBound(sColumnTitles) + 1)
                    ' The header shows the header text; the cells are found by the column name.
                    sColumnTitles(UBound(sColumnTitles)) = cl.Name
                Next
            Next
        Else
            For i As Integer = iSheets To 1 Step -1
                'add a sheet
                XLApp.AddSheet(CStr(i))
                For ii As Integer = 0 To UBound(sColumnTitles)
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, ii + 1) = sColumnTitles(ii)
                    XLApp.MyWorkBook.Sheets(CStr(i)).Cells(1, ii + 1).Font.Bold = True
                    XLApp.ColorInterior(1, (ii + 1).ToString, 15)
                Next
            Next
        End If

        Dim sheetno As Integer = 1
        Dim RecordsCount As Integer = 1
        Dim linecount As Integer = 1

        For Each dgr As DataGridViewRow In dgv.Rows

            If linecount Mod 65000 = 0 Then
                linecount = 1
                sheetno += 1
            End If

            RecordsCount += 1
            linecount += 1
            System.Windows.Forms.Application.DoEvents()
            If Form1.btnExit.Text = "Exit" Then Exit For
            RaiseEvent clsDGV_to_XLS_Event("Row: " & (RecordsCount - 1).ToString & " of " & dgv.Rows.Count.ToString)
            Try
                For ii As Integer = 0 To UBound(sColumnTitles)

                    XLApp.MyWorkBook.Sheets(CStr(sheetno)).Cells(linecount, ii + 1) = dgr.Cells(sColumnTitles(ii)).Value & ""

                    'now add links for the TFN numbers
                    If iLinkOnColumn1 = ii Or iLinkOnColumn2 = ii Then
                        ' The cell value serves as both address and display text. If adding the
                        ' link throws, the rest of that row stays blank.
                        XLApp.MyWorkBook.Sheets(CStr(sheetno)).Hyperlinks.Add(Anchor:=XLApp.MyWorkBook.Sheets(CStr(sheetno)).Cells(linecount, ii + 1), _
                            Address:=dgr.Cells(sColumnTitles(ii)).Value & "", TextToDisplay:=dgr.Cells(sColumnTitles(ii)).Value & "")
                    End If

                Next
            Catch ex As Exception
                'nada
            End Try
        Next

        RaiseEvent clsDGV_to_XLS_Event("")

        XLApp.ExcelApp.Visible = True

        XLApp.Dispose()
        XLApp = Nothing

        MsgBox("Finished exporting to Excel.")

    End Sub

End Class
