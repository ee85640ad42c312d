Imports Base

''' <summary>
''' Base's helpers, form settings, log, Excel automation on the Excel stand-in, and mail on the
''' Outlook stand-in, called as a program built on Base calls them.
''' </summary>
<TestFixture>
Public Class BaseLibraryTests

    <Test>
    Public Sub Util_PathsNumbersAndArrays()
        ' A separator is added only when one is missing.
        Assert.That(clsUtil.Path_FixTrailingSeparator("/a/b"), [Is].EqualTo("/a/b/"))
        Assert.That(clsUtil.Path_FixTrailingSeparator("/a/b/"), [Is].EqualTo("/a/b/"))
        ' The second argument picks the separator, here a backslash.
        Assert.That(clsUtil.Path_FixTrailingSeparator("C:\a", "\"), [Is].EqualTo("C:\a\"))
        Assert.That(clsUtil.dRound(2.345, 2), [Is].EqualTo(2.35))
        ' Halves round away from zero: -2.5 gives -3, whereas Math.Round's default would give -2.
        Assert.That(clsUtil.dRound(-2.5), [Is].EqualTo(-3))
        ' CeilingMultiplier gives the nearest multiple of 5 at or above the value: 7 gives 10, and
        ' -7 gives -5.
        Assert.That(clsUtil.CeilingMultiplier(7, 5), [Is].EqualTo(10))
        Assert.That(clsUtil.CeilingMultiplier(-7, 5), [Is].EqualTo(-5))
        ' DBNull and "abc" give 0. Halves go to the even neighbour, as CInt does: "2.5" gives 2
        ' and 3.5 gives 4.
        Assert.That({clsUtil.BetterCInt(DBNull.Value), clsUtil.BetterCInt("abc"), clsUtil.BetterCInt("2.5"), clsUtil.BetterCInt(3.5)}, [Is].EqualTo({0, 0, 2, 4}))
        Assert.That(clsUtil.BetterCDbl(""), [Is].EqualTo(0))
        Assert.That(clsUtil.BetterCBool("True") AndAlso Not clsUtil.BetterCBool(DBNull.Value), [Is].True)
        Assert.That(clsUtil.FixNullNothing(DBNull.Value), [Is].EqualTo(""))
        Assert.That(clsUtil.GetValue(Of Integer)(DBNull.Value), [Is].EqualTo(0))
        ' 9 - 2 = 7.
        Assert.That(clsUtil.Max(3, 9, 2) - clsUtil.Min(3, 9, 2), [Is].EqualTo(7))
        ' Bits count from 0: 8 is binary 1000, so bit 3 is set and bit 2 is not.
        Assert.That(clsUtil.BitIsSet(8, 3) AndAlso Not clsUtil.BitIsSet(8, 2), [Is].True)
        ' Bit 31 of a Long is that bit alone.
        Dim oUtil As New clsUtil
        ' 2 to the power 31 is 2147483648, a positive Long with only bit 31 set.
        Assert.That(oUtil.BitSet(0, 31), [Is].EqualTo(&H80000000L))
        ' &H100000000 has only bit 32 set, so bit 31 reads as clear.
        Assert.That(oUtil.BitIsSet(&H100000000L, 31), [Is].False)
        ' Distinct values keep the order in which they first appear.
        Assert.That(clsUtil.DistinctStringInArray({"a", "b", "a"}), [Is].EqualTo({"a", "b"}))
        ' A string of spaces counts as empty and is dropped.
        Assert.That(clsUtil.RemoveEmptyStringInArray({"a", " ", "", "b"}), [Is].EqualTo({"a", "b"}))
        Dim bMarks() As Boolean = Nothing
        ' Duplicates are found ignoring case: "ABC" repeats "abc". The first occurrence is not
        ' marked.
        clsUtil.MarkDuplicatesInArrray({"abc", "ABC", "x"}, bMarks)
        Assert.That(bMarks, [Is].EqualTo({False, True, False}))
        ' Only the first occurrence of each value is marked unique, again ignoring case.
        clsUtil.MarkUniqueInArrray({"abc", "ABC", "x"}, bMarks)
        Assert.That(bMarks, [Is].EqualTo({True, False, True}))
        Assert.That(clsUtil.Date_yyyy_MM_dd(New Date(2026, 3, 4)), [Is].EqualTo("2026-03-04"))
    End Sub

    <Test>
    Public Sub Util_FilesFoldersAndProcesses()
        Dim sFiles() As String = TestSetup.MakeFiles("unique", "report.pdf", "report1.pdf")
        Dim sBase As String = Path.Combine(Path.GetDirectoryName(sFiles(0)), "report")
        ' report.pdf and report1.pdf already exist, so the first free name is report2. It is
        ' returned without the extension.
        Assert.That(clsUtil.Find_Unique_FileName(sBase, ".pdf"), [Is].EqualTo(sBase & "2"))
        Assert.That(clsUtil.CreateDirectory(Path.Combine(TestSetup.Folder, "new", "nested")), [Is].True)
        Assert.That(Directory.Exists(Path.Combine(TestSetup.Folder, "new", "nested")), [Is].True)
        ' No process by that name runs, so the count is 0.
        Assert.That(clsUtil.IsProcessRunning("no such process"), [Is].EqualTo(0))
        Assert.That(New clsFileInfoEx(sFiles(0)).ToString, [Is].EqualTo("report.pdf"))
        ' A path made of a null character is invalid. FileInfo stays Nothing and ToString gives an
        ' empty string rather than throwing.
        Assert.That(New clsFileInfoEx(vbNullChar).FileInfo, [Is].Null)
        Assert.That(New clsFileInfoEx(vbNullChar).ToString, [Is].Empty)
    End Sub

    <Test>
    Public Sub FormSettings_SaveAndLoadTheFormAndItsControls()
        Dim oSettings As New clsMainFormSettings
        Using oForm As Form = SettingsForm()
            ' As a program does: its settings are loaded at start, then changed and saved.
            oSettings.LoadFormSettings(oForm)
            Dim bFirstRun As Boolean = oSettings.FirstRunOnThisPC
            oForm.Size = New Drawing.Size(640, 480)
            ' The tab control, the text box and the radio buttons are nested in tab pages or a
            ' group box. The settings must reach controls at every depth.
            DirectCast(oForm.Controls.Find("tabSettings", True)(0), TabControl).SelectedIndex = 1
            DirectCast(oForm.Controls.Find("chkSettings", True)(0), CheckBox).Checked = False
            oForm.Controls.Find("txtSettings", True)(0).Text = "kept text"
            DirectCast(oForm.Controls.Find("optSecond", True)(0), RadioButton).Checked = True
            oSettings.SaveFormSettings(oForm)
        End Using
        ' A second form with the same control names: settings are restored by name, not by object.
        Using oForm As Form = SettingsForm()
            ' This check box is added after the save, so no setting exists for it.
            oForm.Controls.Add(New CheckBox With {.Name = "chkNeverSaved"})
            oSettings.LoadFormSettings(oForm)
            Assert.That(oForm.Size, [Is].EqualTo(New Drawing.Size(640, 480)))
            Assert.That(DirectCast(oForm.Controls.Find("tabSettings", True)(0), TabControl).SelectedIndex, [Is].EqualTo(1))
            Assert.That(DirectCast(oForm.Controls.Find("chkSettings", True)(0), CheckBox).Checked, [Is].False)
            Assert.That(oForm.Controls.Find("txtSettings", True)(0).Text, [Is].EqualTo("kept text"))
            Assert.That(DirectCast(oForm.Controls.Find("optSecond", True)(0), RadioButton).Checked, [Is].True)
            ' A control never saved is checked.
            Assert.That(DirectCast(oForm.Controls.Find("chkNeverSaved", True)(0), CheckBox).Checked, [Is].True)
        End Using
    End Sub

    ''' <summary>
    ''' A form named SettingsForm with a tab control, a check box, a text box and two radio buttons.
    ''' </summary>
    Private Shared Function SettingsForm() As Form
        Dim oForm As New Form With {.Name = "SettingsForm"}
        Dim oTabs As New TabControl With {.Name = "tabSettings"}
        oTabs.TabPages.Add("one")
        oTabs.TabPages.Add("two")
        Dim oGroup As New GroupBox With {.Name = "grpSettings"}
        oGroup.Controls.Add(New RadioButton With {.Name = "optFirst"})
        ' The two radio buttons share one group, so checking optSecond clears optFirst.
        oGroup.Controls.Add(New RadioButton With {.Name = "optSecond"})
        oTabs.TabPages(0).Controls.Add(oGroup)
        oTabs.TabPages(1).Controls.Add(New TextBox With {.Name = "txtSettings"})
        oForm.Controls.Add(oTabs)
        oForm.Controls.Add(New CheckBox With {.Name = "chkSettings"})
        oForm.Show()
        Return oForm
    End Function

    <Test>
    Public Sub FormSettings_SaveADataTableToAResxAndReadItBack()
        Dim oSettings As New clsMainFormSettings
        Dim dtSaved As New DataTable("RecentLists")
        dtSaved.Columns.Add("Path and File Name")
        dtSaved.Rows.Add("/x/a.dgn")
        ' The table is stored under its own name, "RecentLists".
        oSettings.SaveDtToResource(dtSaved)
        Dim dtRead As New DataTable("RecentLists")
        ' A fresh table with the same name is filled from what was stored, columns included.
        oSettings.GetDtFromResource(dtRead)
        Assert.That(dtRead.Rows.Cast(Of DataRow).Select(Function(oRow) oRow(0)), [Is].EqualTo({"/x/a.dgn"}))
        Dim dtMissing As New DataTable("NeverSaved")
        oSettings.GetDtFromResource(dtMissing)
        ' A name never saved leaves the table untouched, with no columns and no exception.
        Assert.That(dtMissing.Columns.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ErrorAndLog_WriteEachEntryToTheLogFile()
        Dim sLog As String = clsLogToFile.Get_LogPathAndFileName()
        ' The log file is shared with the other tests. Only text written after iStart is checked.
        Dim iStart As Integer = If(File.Exists(sLog), File.ReadAllText(sLog).Length, 0)
        ' FormatErrorText returns False after logging the exception.
        Assert.That(clsError.FormatErrorText(New InvalidOperationException("boom"), "While testing"), [Is].False)
        For Each iTitle As clsLogToFile.Title In {clsLogToFile.Title.StartProg, clsLogToFile.Title.Info, clsLogToFile.Title.Warn, clsLogToFile.Title.Trace, clsLogToFile.Title.EndProg, clsLogToFile.Title.SingleLineOnly}
            Assert.That(clsLogToFile.WriteToErrorLog(iTitle, "note " & iTitle.ToString), [Is].True)
        Next
        Dim sWritten As String = File.ReadAllText(sLog).Substring(iStart)
        ' Entries use CRLF between their lines on every platform.
        StringAssert.Contains("Log Type: Exception" & vbCrLf & "Message: While testing" & vbCrLf & "Type: System.InvalidOperationException", sWritten)
        StringAssert.Contains("boom", sWritten)
        StringAssert.Contains("Log Type: Start Program", sWritten)
        For Each sType As String In {"Info", "Warn", "Trace", "End"}
            StringAssert.Contains("Log Type: " & sType & vbCrLf & "Message: note ", sWritten)
        Next
        ' SingleLineOnly writes the message on a line of its own, without the "Log Type" heading
        ' the other titles get.
        StringAssert.Contains(vbCrLf & "note SingleLineOnly" & vbCrLf, sWritten)
    End Sub

    <Test>
    Public Sub Excel_WritesReadsColoursCommentsSavesAndImportsASheet()
        Dim sFile As String = Path.Combine(TestSetup.Folder, "sheet.xls")
        Dim oExcel As New clsExcel
        Assert.That(oExcel.StartExcel(True, False, True), [Is].True)
        Assert.That(oExcel.AddSheet("Data"), [Is].Not.Null)
        oExcel.MySheet.Cells(1, 1).Value = "Name"
        oExcel.MySheet.Cells(1, 2).Value = "Qty"
        oExcel.MySheet.Cells(2, 1).Value = "a.dgn"
        oExcel.MySheet.Cells(2, 2).Value = "5"
        oExcel.MySheet.Cells(3, 1).Value = "b.dgn"
        ' Column numbers map to letters: 28 = 26 + 2, so it gives "AB".
        Assert.That({oExcel.ColumnLetter(1), oExcel.ColumnLetter(26), oExcel.ColumnLetter(28)}, [Is].EqualTo({"A", "Z", "AB"}))

        Dim sColumn() As String = Nothing
        ' Reading starts at row 2, and each value lands at the index equal to its row number.
        ' Indices 0 and 1 are therefore skipped.
        oExcel.ReadColumn("A", sColumn, 2)
        Assert.That(sColumn.Skip(2), [Is].EqualTo({"a.dgn", "b.dgn"}))
        Dim dtColumn As DataTable = Nothing
        ' The column can also be given as a number in text. The DataTable form holds "5" from B2
        ' and an empty value from B3.
        oExcel.ReadColumn("2", dtColumn, 2)
        Assert.That(dtColumn.Rows.Cast(Of DataRow).Select(Function(oRow) oRow(0).ToString), [Is].EqualTo({"5", ""}))
        Dim sRow() As String = Nothing
        oExcel.ReadRow("1", sRow)
        ' Index 1 onward holds columns 1 and 2 of row 1.
        Assert.That(sRow.Skip(1), [Is].EqualTo({"Name", "Qty"}))
        ' The last used row is 3, the "b.dgn" row.
        Assert.That(oExcel.GetLastRow("Data"), [Is].EqualTo(3))

        oExcel.ColorInterior(1, "B", 15)
        Assert.That(oExcel.MySheet.Range("B1").Interior.ColorIndex, [Is].EqualTo(15))
        oExcel.CommentAddReplace(2, 1, "first")
        ' A second comment on the same cell replaces the first.
        oExcel.CommentAddReplace(2, 1, "second")
        Assert.That(oExcel.CommentGetText(2, 1), [Is].EqualTo("second"))
        ' A cell with no comment gives an empty string.
        Assert.That(oExcel.CommentGetText(3, 1), [Is].EqualTo(""))

        Assert.That(oExcel.SaveAs(sFile), [Is].True)
        Assert.That(oExcel.CloseWorkbook(False), [Is].True)
        ' The workbook is reopened read-only, and its ReadOnly flag shows it.
        Assert.That(oExcel.OpenWorkbook(sFile, bReadOnly:=True) AndAlso oExcel.oMyWorkBook.ReadOnly, [Is].True)
        Assert.That(oExcel.CloseWorkbook(False), [Is].True)
        Dim dtImported As DataTable = oExcel.ImportSheetData(sFile, 1)
        ' The header row comes back as data. The empty B3 gives "b.dgn," with nothing after the
        ' comma.
        Assert.That(dtImported.Rows.Cast(Of DataRow).Select(Function(oRow) String.Join(",", oRow.ItemArray)), [Is].EqualTo({"Name,Qty", "a.dgn,5", "b.dgn,"}))
        ' After CloseWorkbook the file is no longer open.
        Assert.That(oExcel.IsFileOpen_SetWorkbook(sFile), [Is].False)
        ' A sheet past the last one gives no rows.
        Assert.That(oExcel.ImportSheetData(sFile, 9).Rows.Count, [Is].EqualTo(0))

        ' ExportToExcel writes every column of the table, here six.
        Dim dsExport As New DataSet
        Dim dtExport As DataTable = dsExport.Tables.Add()
        For Each sName As String In {"A", "B", "C", "D", "E", "F"}
            dtExport.Columns.Add(sName)
        Next
        dtExport.Rows.Add("1", "2", "3", "4", "5", "6")
        Dim sExport As String = Path.Combine(TestSetup.Folder, "export.xls")
        Dim sError As String = Nothing
        Assert.That(oExcel.ExportToExcel(sExport, dsExport, "Export", sError), [Is].True, sError)
        ' The exported file is read back through a new Excel application object, apart from
        ' oExcel.
        Dim oExported As Excel.Worksheet = New Excel.Application().Workbooks.Open(sExport).Sheets(1)
        ' Row 1 holds the column names and row 2 the values, so column 6 gives "F" and "6".
        Assert.That({oExported.Cells(1, 6).Value, oExported.Cells(2, 6).Value}, [Is].EqualTo({"F", "6"}))
        oExcel.Dispose()
    End Sub

    <Test>
    Public Sub DataTableToXls_WritesTheTableIntoASavedWorkbook()
        Dim sFile As String = Path.Combine(TestSetup.Folder, "table.xls")
        Dim dt As New DataTable
        dt.Columns.Add("Path and File Name")
        dt.Columns.Add("Status")
        dt.Rows.Add("/x/a.dgn", "Printed OK.")
        Dim sEvents As New List(Of String)
        ' The delegate is kept in a variable so that the same instance can be removed afterwards.
        Dim oEvent As clsDataTable_To_XLS.DataTableToXLSEventEventHandler = Sub(sText) sEvents.Add(sText)
        ' The event is Shared. Removing the handler in Finally stops later tests from adding to
        ' sEvents.
        AddHandler clsDataTable_To_XLS.DataTableToXLSEvent, oEvent
        Try
            clsDataTable_To_XLS.WriteDataTableToXLS_COM(dt, Nothing, sFile, True, False)
        Finally
            RemoveHandler clsDataTable_To_XLS.DataTableToXLSEvent, oEvent
        End Try
        ' One progress message per row, then the closing message.
        Assert.That(sEvents, [Is].EqualTo({"Row: 1 of 1", "Finished exporting to Excel."}))
        ' The table was written to a sheet named "1".
        Dim oSheet As Excel.Worksheet = New Excel.Application().Workbooks.Open(sFile).Sheets("1")
        Assert.That({oSheet.Cells(1, 1).Value, oSheet.Cells(1, 2).Value, oSheet.Cells(2, 1).Value, oSheet.Cells(2, 2).Value}, [Is].EqualTo({"Path and File Name", "Status", "/x/a.dgn", "Printed OK."}))
    End Sub

    ''' <summary>
    ''' Sends through clsOutlookRedemption; returns its answer and, in sSent, what the stand-in sent.
    ''' </summary>
    Private Shared Function SendMail(ByVal sTo As String, ByVal sAttachments As String, ByRef sSent As String) As Exception
        Dim oSent As New StringWriter
        Dim oConsole As TextWriter = Console.Out
        Console.SetOut(oSent)
        Try
            ' Send_Mail returns the exception, or Nothing on success, rather than throwing.
            Return New clsOutlookRedemption().Send_Mail(sTo, "cc@example.org", "bcc@example.org", "Batch report", "Three files printed.", sAttachments)
        Finally
            ' The console is restored in Finally, so a failing send still puts it back. sSent is
            ' read only after that.
            Console.SetOut(oConsole)
            sSent = oSent.ToString
        End Try
    End Function

    <Test>
    Public Sub Mail_IsSentWithItsRecipientsSubjectBodyAndAttachments()
        Dim sFiles() As String = TestSetup.MakeFiles("mail", "report.txt")
        Dim sSent As String = Nothing
        ' The empty entry between ";;" is skipped, and the trailing "; " adds no second
        ' attachment.
        Assert.That(SendMail("to@example.org;;second@example.org", sFiles(0) & "; ", sSent), [Is].Null)
        ' The text is split on LF and each CR trimmed, so either line ending compares the same.
        ' The final "" follows the last newline.
        Assert.That(sSent.Split({vbLf}, StringSplitOptions.None).Select(Function(sLine) sLine.TrimEnd(ChrW(13))),
                    [Is].EqualTo({"mail: send", "To: to@example.org", "To: second@example.org", "Cc: cc@example.org", "Bcc: bcc@example.org", "Subject: Batch report", "Attachment: " & sFiles(0), "", "Three files printed.", "mail: end", ""}))
    End Sub

    <Test>
    Public Sub Mail_ThatCannotBeSent_ReturnsTheError()
        Dim sSent As String = Nothing
        ' The attachment does not exist, so adding it fails and its COMException is returned.
        Assert.That(SendMail("to@example.org", Path.Combine(TestSetup.Folder, "missing.txt"), sSent), [Is].InstanceOf(Of Runtime.InteropServices.COMException))
        ' "nobody" has no "@" and does not resolve, so the send is refused.
        Assert.That(SendMail("nobody", "", sSent), [Is].InstanceOf(Of Runtime.InteropServices.COMException))
        ' The refused send failed before writing anything.
        Assert.That(sSent, [Is].Empty)
        ' Without Outlook and Redemption (their stand-in out of reach) the error comes back too.
        Dim sStandIn As String = GetType(Redemption.MAPIUtils).Assembly.Location
        File.Move(sStandIn, sStandIn & ".hidden")
        Try
            Assert.That(SendMail("to@example.org", "", sSent), [Is].InstanceOf(Of Exception))
        Finally
            File.Move(sStandIn & ".hidden", sStandIn)
        End Try
    End Sub

End Class
