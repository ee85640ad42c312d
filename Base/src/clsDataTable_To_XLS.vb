' Exports a DataTable to an .xls workbook in one of two ways, and both report progress through the
' shared DataTableToXLSEvent. The ODBC path asks for a file and uses clsExcel to create a workbook
' with one header-only sheet per 65000 rows. It saves and closes that workbook, fills it with one
' INSERT per row through the Excel ODBC driver, then reopens Excel to bold and shade the headers.
' The COM path writes every cell directly as text and can save and close. In both paths the column
' titles also serve as DataRow lookup keys, so they must match the table's column names.
Imports System.Data.Odbc

Public Class clsDataTable_To_XLS

    ''' <summary>
    ''' Raised with "Row: n of total" for each row and with a closing message; because the event is
    ''' Shared, every handler sees exports from either method.
    ''' </summary>
    Public Shared Event DataTableToXLSEvent(ByVal Text As String)

    ''' <summary>
    ''' Returns quietly if the dialog is cancelled, the file name is empty or the save fails; it
    ''' shows a message box if Excel can't start or no workbook can be added.
    ''' </summary>
    Public Shared Sub WriteDataTableToXLS_ODBC(ByRef dt As DataTable, Optional ByVal sColumnTitles() As String = Nothing)
        Dim iRowNumber, i As Integer

        'create new Excel file
        Dim XLApp As clsExcel
        Dim Dir_File As New SaveFileDialog()
        Dir_File.Filter = "xls files (*.xls)|*.xls|All files (*.*)|*.*"
        ' Index 2 selects "All files", so a name typed without an extension gets ".xls" appended
        ' below.
        Dir_File.FilterIndex = 2
        Dir_File.RestoreDirectory = True

        Dim i_NumberOfSheetsNeeded As Integer

        If Dir_File.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else

            If Len(Dir_File.FileName) < 1 Then Exit Sub
            ' For example, "report" becomes "report.xls" and "report.csv" becomes
            ' "report.csv.xls".
            If IO.Path.GetExtension(Dir_File.FileName).ToLower <> ".xls" Then Dir_File.FileName = Dir_File.FileName & ".xls"

            XLApp = New clsExcel

            If XLApp.ConnectToExcel(True, False, True, True) <> 1 Then
                If Not XLApp.StartExcel(True, False, True) Then
                    MsgBox("Cannot start Excel!")
                    Exit Sub
                End If
            End If

            If Not (XLApp.AddWorkbook()) Then
                MsgBox("Cannot create new Excel file!")
                Exit Sub
            End If

            ' The quotient is truncated and 1 is added: 0 rows gives 1 sheet, 64999 rows gives 1
            ' and 65000 rows gives 2.
            i_NumberOfSheetsNeeded = CInt(Int(dt.Rows.Count / 65000)) + 1
            If i_NumberOfSheetsNeeded < 1 Then i_NumberOfSheetsNeeded = 1

            ' ReDim Preserve on a Nothing array creates one slot; each column after the first adds
            ' another, so the titles follow column order.
            If sColumnTitles Is Nothing Then
                ReDim Preserve sColumnTitles(0)

                iRowNumber = 0
                For Each dc As DataColumn In dt.Columns
                    iRowNumber = iRowNumber + 1
                    If iRowNumber > 1 Then
                        ReDim Preserve sColumnTitles(UBound(sColumnTitles) + 1)
                    End If
                    sColumnTitles(UBound(sColumnTitles)) = dc.ToString
                Next
            End If

            Dim sInsertCoulmns As String = ""
            For i = 0 To UBound(sColumnTitles)
                sInsertCoulmns = sInsertCoulmns & "[" & sColumnTitles(i) & "],"
            Next
            ' Drops the trailing comma; titles A and B give "[A],[B]".
            sInsertCoulmns = Mid(sInsertCoulmns, 1, Len(sInsertCoulmns) - 1)

            ' Sheets are added from the highest number down and then addressed by the name
            ' CStr(z); the INSERT later targets that same name as "[z$]".
            For z As Integer = i_NumberOfSheetsNeeded To 1 Step -1
                XLApp.AddSheet(z)

                If sColumnTitles Is Nothing Then
                    iRowNumber = 0
                    For Each dc As DataColumn In dt.Columns
                        iRowNumber = iRowNumber + 1
                        XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, iRowNumber) = dc.ToString
                    Next
                Else
                    For i = 0 To UBound(sColumnTitles)
                        XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, i + 1) = sColumnTitles(i)
                    Next
                End If
            Next z

            ' The header row has to be saved first, because the INSERT statements name their
            ' columns by these header texts.
            If Not (XLApp.SaveAs(Dir_File.FileName)) Then
                Exit Sub
            End If

            XLApp.ExcelApp.Interactive = True

            ' The workbook is closed without saving again, and the forced collection and
            ' finalization clean up the released COM references before the driver opens the same
            ' file.
            XLApp.CloseWorkbook(False)
            XLApp = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            Dim Provider, DriverId, FileType As String
            Provider = ""
            Dim InputFile = Dir_File.FileName

            Dim UID As String = "UID=;"
            Dim PWD As String = "PWD=;"
            Dim DRIVER As String = "DRIVER={Microsoft Excel Driver (*.xls)};"
            DriverId = "DriverId=790;"
            FileType = "ReadOnly=FALSE;"
            InputFile = "DBQ=" & InputFile

            Dim oConnection As OdbcConnection = New OdbcConnection
            oConnection.ConnectionString = "Provider=MSDASQL.1;" & UID & PWD & Provider & DRIVER & DriverId & FileType & InputFile
            Dim sExcelInsertValues As String = ""
            Dim oCommand As OdbcCommand

            Dim i_ExcelRowNum As Integer = 1
            Dim iDataRowNumber As Integer

            Try
                oCommand = New OdbcCommand
                oConnection.Open()

                For Each oDR As DataRow In dt.Rows

                    iDataRowNumber = iDataRowNumber + 1

                    i_ExcelRowNum = i_ExcelRowNum + 1

                    ' Lets the UI and any event handlers repaint during a long export.
                    Application.DoEvents()

                    RaiseEvent DataTableToXLSEvent("Row: " & iDataRowNumber.ToString & " of " & dt.Rows.Count.ToString)

                    ' Excel rows start at 2 below the header; data row 64999 lands on row 65000,
                    ' which is sheet 1, and data row 65000 lands on row 65001, which gives Ceiling
                    ' 2, sheet "2".
                    Dim iWhichExcelToWriteTo As Integer = Math.Ceiling(i_ExcelRowNum / 65000)

                    Dim sOdbcSheetId As String = iWhichExcelToWriteTo.ToString
                    sExcelInsertValues = String.Empty
                    For i = 0 To UBound(sColumnTitles)
                        ' Each value becomes a quoted text literal with any single quotes doubled,
                        ' so O'Neil is written as 'O''Neil'.
                        sExcelInsertValues = sExcelInsertValues & "'" & Replace(oDR(sColumnTitles(i)).ToString, "'", "''") & "',"
                    Next
                    sExcelInsertValues = Mid(sExcelInsertValues, 1, Len(sExcelInsertValues) - 1)

                    ' The values are added after the placeholders are replaced, so a value holding a
                    ' placeholder word stays as it is.
                    Dim InsertString As String = "INSERT INTO [TABLE_NAME$] (COLUMNS) VALUES ("

                    InsertString = Replace(InsertString, "TABLE_NAME", sOdbcSheetId)

                    InsertString = Replace(InsertString, "COLUMNS", sInsertCoulmns)

                    oCommand.CommandText = InsertString & sExcelInsertValues & ")"
                    oCommand.Connection = oConnection
                    oCommand.ExecuteNonQuery()


                Next

                oConnection.Close()

                RaiseEvent DataTableToXLSEvent("")

                ' Opens the finished file with its associated program, then attaches through
                ' clsExcel to format the headers.
                Process.Start(Dir_File.FileName)

                XLApp = New clsExcel

                If XLApp.ConnectToExcel(True, False, True, True) <> 1 Then
                    If Not XLApp.StartExcel(True, False, True) Then
                        MsgBox("Cannot start Excel!")
                        Exit Try
                    End If
                End If

                For z As Integer = i_NumberOfSheetsNeeded To 1 Step -1
                    For i = 0 To UBound(sColumnTitles)
                        XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, i + 1).Font.Bold = True
                        XLApp.ColorInterior(1, (i + 1).ToString, 15)
                    Next
                Next z

                XLApp.ExcelApp.Interactive = True

                MsgBox("Finished exporting to Excel.")


            Catch ex As Exception
                ' Errors go to clsError.FormatErrorText, and the Finally block still closes the
                ' connection.
                clsError.FormatErrorText(ex, "")

            Finally
                oConnection.Close()

            End Try

        End If

    End Sub


    ''' <summary>
    ''' The workbook is saved only when a path is given; with no path, Excel stays open and visible
    ''' with the unsaved data.
    ''' </summary>
    Public Shared Sub WriteDataTableToXLS_COM(ByRef dt As DataTable, Optional ByVal sColumnTitles() As String = Nothing, Optional ByVal sFilePathAndName As String = "", Optional ByVal bCloseWorkbook As Boolean = True, Optional ByVal bCloseExcel As Boolean = True)
        Dim iRowNumber, i As Integer

        Dim XLApp As New clsExcel

        ' The count of Excel processes decides the route: 0 starts Excel, 1 connects to it and
        ' adds a workbook, and more than 1 aborts with a message.
        Dim iNumberOfExcelProcesses As Integer = XLApp.IsProcessRunning("excel")
        If iNumberOfExcelProcesses > 1 Then
            MsgBox("You have multiple Excel sessions open!" & vbCrLf & "Please close the extra Excel sessions and try again!")
            Exit Sub
        ElseIf iNumberOfExcelProcesses = 1 Then
            If XLApp.ConnectToExcel(True, False, True, True) = 0 Then
                MsgBox("Cannot connect to Excel!")
                Exit Sub
            Else
                XLApp.AddWorkbook()
            End If
        ElseIf iNumberOfExcelProcesses = 0 Then
            Application.DoEvents()
            If Not XLApp.StartExcel(True, False, True) Then
                MsgBox("Cannot connect to Excel!")
                Exit Sub
            End If
        End If

        ' Excel is hidden while the cells are being written.
        XLApp.ExcelApp.Visible = False

        'create new Excel file
        Dim iWhichExcelToWriteTo As Integer
        Dim iCurrentExcelRowNum As Integer
        Dim exWS As Object
        Dim ra As Object


        Dim i_NumberOfSheetsNeeded As Integer
        i_NumberOfSheetsNeeded = CInt(Int(dt.Rows.Count / 65000)) + 1
        If i_NumberOfSheetsNeeded < 1 Then i_NumberOfSheetsNeeded = 1

        If sColumnTitles Is Nothing Then

            For z As Integer = i_NumberOfSheetsNeeded To 1 Step -1
                XLApp.AddSheet(z)

                ' This resets the titles to one slot on each sheet pass, so they are rebuilt from
                ' the column names every time and end the same.
                ReDim Preserve sColumnTitles(0)

                iRowNumber = 0
                For Each dc As DataColumn In dt.Columns
                    iRowNumber = iRowNumber + 1
                    XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, iRowNumber) = dc.ToString
                    XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, iRowNumber).Font.Bold = True
                    XLApp.ColorInterior(1, iRowNumber.ToString, 15)

                    If iRowNumber > 1 Then
                        ReDim Preserve sColumnTitles(UBound(sColumnTitles) + 1)
                    End If
                    sColumnTitles(UBound(sColumnTitles)) = dc.ToString
                Next

            Next z

        Else

            For z As Integer = i_NumberOfSheetsNeeded To 1 Step -1
                XLApp.AddSheet(z)
                For i = 0 To UBound(sColumnTitles)
                    XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, i + 1) = sColumnTitles(i)
                    XLApp.MyWorkBook.Sheets(CStr(z)).Cells(1, i + 1).Font.Bold = True
                    XLApp.ColorInterior(1, (i + 1).ToString, 15)
                Next i

            Next z


        End If

        iCurrentExcelRowNum = 1
        iWhichExcelToWriteTo = 1
        iRowNumber = 1

        exWS = XLApp.MyWorkBook.Sheets(CStr(iWhichExcelToWriteTo))
        For i = 0 To UBound(sColumnTitles)
            ' Every data column gets the "@" text format before filling, so values such as leading
            ' zeros stay exactly as written.
            exWS.Columns(XLApp.ColumnLetter(i + 1) & ":" & XLApp.ColumnLetter(i + 1)).NumberFormat = "@"
        Next

        For Each oDR As DataRow In dt.Rows
            ' The check runs before the increment, so each sheet gets data on rows 2 through 65000
            ' (64999 rows); the next row then resets the counter to 1 and moves to the next
            ' numbered sheet.
            If iCurrentExcelRowNum Mod 65000 = 0 Then
                iCurrentExcelRowNum = 1
                iWhichExcelToWriteTo = iWhichExcelToWriteTo + 1
                exWS = XLApp.MyWorkBook.Sheets(CStr(iWhichExcelToWriteTo))
            End If

            iRowNumber = iRowNumber + 1

            iCurrentExcelRowNum = iCurrentExcelRowNum + 1

            Application.DoEvents()

            ' iRowNumber starts at 1 for the header, so subtracting 1 gives the data row count.
            RaiseEvent DataTableToXLSEvent("Row: " & (iRowNumber - 1).ToString & " of " & dt.Rows.Count.ToString)

            For i = 0 To UBound(sColumnTitles)

                ' The value is looked up by title, and ToString turns DBNull into an empty cell.
                exWS.Cells(iCurrentExcelRowNum, i + 1).Value = oDR(sColumnTitles(i)).ToString

            Next
        Next


        ' AutoFit is applied only to the columns of exWS, the last sheet written to.
        ra = exWS.Range(exWS.Cells(1, 1), exWS.Cells(1, UBound(sColumnTitles) + 1))
        ra.EntireColumn.AutoFit()


        If sFilePathAndName <> "" Then
            ' Alerts are switched off only around SaveAs and switched back on right after.
            XLApp.DisplayAlerts = False
            XLApp.SaveAs(sFilePathAndName)
            XLApp.DisplayAlerts = True

            ' The workbook is closed or Excel ended only when a path was given and the matching
            ' flag is set.
            If bCloseWorkbook Then XLApp.CloseWorkbook(True)

            If bCloseExcel Then
                XLApp.EnsureProcessKilled(IntPtr.Zero, XLApp.ExcelApp.caption)
            End If

        End If

        ' Excel is made visible and interactive again whenever it was not asked to close or
        ' nothing was saved.
        If bCloseExcel = False Or sFilePathAndName = "" Then
            XLApp.ExcelApp.Visible = True
            XLApp.ExcelApp.Interactive = True
        End If

        ' The wrapper is disposed on every path that reaches here, before the final message is
        ' raised.
        XLApp.Dispose()
        XLApp = Nothing

        RaiseEvent DataTableToXLSEvent("Finished exporting to Excel.")

    End Sub

End Class
