''' <summary>
''' Export to Excel from the three lists and the Load File List tab, on the Excel stand-in.
''' </summary>
<TestFixture>
Public Class ExcelTests

    ''' <summary>
    ''' Each call opens a new Excel.Application and takes the last entry of its Workbooks
    ''' collection, which is counted from 1; with no workbooks it returns Nothing instead of
    ''' indexing, so a first export can still be compared with the result taken before it.
    ''' </summary>
    Private Shared Function NewestWorkbook() As Excel.Workbook
        Dim oExcel As New Excel.Application
        If oExcel.Workbooks.Count = 0 Then Return Nothing
        Return oExcel.Workbooks(oExcel.Workbooks.Count)
    End Function

    Private Shared Function Column(ByVal oSheet As Excel.Worksheet, ByVal iColumn As Integer) As String()
        ' The row of the cell that SpecialCells(11) returns is taken as the last row, and rows 1
        ' to that row are read; a header and two files give three values.
        Dim iLastRow As Integer = oSheet.Cells.SpecialCells(11).Row
        ' CStr of an empty cell's Value gives Nothing, which is what the empty-cell test expects
        ' in the middle column.
        Return Enumerable.Range(1, iLastRow).Select(Function(iRow) CStr(oSheet.Cells(iRow, iColumn).Value)).ToArray()
    End Function

    <Test>
    Public Sub ExportToExcel_WritesEachListIntoANewWorkbook()
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        DropFiles(oForm.UserDGV_DragDrop.DataGridView1, "/x/a.dgn", "/x/b.dgn")
        oForm.UserDGV_SearchFolders.DataGridView1.Rows.Add("/y/c.dgn")
        ' Results are bound as a DataTable, not added as rows, so the Button1 export reads a
        ' data-bound grid with two columns.
        Dim dtResults As New DataTable
        dtResults.Columns.Add("Path and File Name")
        dtResults.Columns.Add("Status")
        dtResults.Rows.Add("/z/d.dgn", "Zipped OK.")
        oForm.UserDGV_BatchResults.DataGridView1.DataSource = dtResults

        ' Each export button maps to its expected columns in column order; each array is the
        ' header text followed by the values from row 2 down.
        Dim oLists As New Dictionary(Of Button, String()()) From {
            {oForm.btnExportToExcelDragDrop, {New String() {"Path and File Name", "/x/a.dgn", "/x/b.dgn"}}},
            {oForm.btnExportToExcelSearchFolders, {New String() {"Path and File Name", "/y/c.dgn"}}},
            {oForm.Button1, {New String() {"Path and File Name", "/z/d.dgn"}, New String() {"Status", "Zipped OK."}}}}
        For Each oList In oLists
            ' The button's own tab is shown, as a user sees it.
            Dim oPage As TabPage = CType(oList.Key.Parent, TabPage)
            ' The page is selected in whatever TabControl holds it, so the button is on the
            ' visible tab when it is pressed.
            CType(oPage.Parent, TabControl).SelectedTab = oPage
            ' For the button on TabPage3, the first tab of tabFilesSelection_BatchResults is
            ' selected as well.
            If oPage Is oForm.TabPage3 Then oForm.tabFilesSelection_BatchResults.SelectTab(0)
            ' The newest workbook before the press is kept so that the SameAs check after it
            ' proves each export added a workbook of its own.
            Dim oBefore As Excel.Workbook = NewestWorkbook()
            ' Exactly one message must appear, the finishing one; any extra dialog would fail the
            ' comparison.
            Assert.That(Press(oList.Key), [Is].EqualTo({"Finished exporting to Excel."}))
            Dim oSheet As Excel.Worksheet = NewestWorkbook().Sheets("1")
            Assert.That(NewestWorkbook(), [Is].Not.SameAs(oBefore))
            ' Excel columns count from 1 and the expected arrays from 0, hence iColumn - 1.
            For iColumn As Integer = 1 To oList.Value.Length
                Assert.That(Column(oSheet, iColumn), [Is].EqualTo(oList.Value(iColumn - 1)))
            Next
            ' Only the first header cell is checked for bold.
            Assert.That(oSheet.Cells(1, 1).Font.Bold, [Is].True)
        Next
        ' After all three exports the Exit button must read Exit again.
        Assert.That(oForm.btnExit.Text, [Is].EqualTo("Exit"))
    End Sub

    <Test>
    Public Sub ExportToExcel_OfAGridWithHeaderTextsOfItsOwnAndAnEmptyCell_WritesEveryCell()
        Dim oForm As Batch_DGN.Form1 = MainForm()
        ' Without the new-row placeholder, the grid's rows are exactly the one row added below.
        Dim oGrid As New DataGridView With {.AllowUserToAddRows = False}
        ' Column names differ from header texts, so the sheet's first row proves the export writes
        ' HeaderText rather than Name.
        oGrid.Columns.Add("colPath", "Path and File Name")
        oGrid.Columns.Add("colStatus", "Status")
        oGrid.Columns.Add("colDate", "Date")
        ' The Nothing in the middle cell must come out as an empty cell, and the column after it
        ' must still be written.
        oGrid.Rows.Add("/x/a.dgn", Nothing, "today")
        Dim oExporter As New Batch_DGN.clsDGV_to_XLS
        ' As during an export from the window, the Exit button reads Cancel.
        oForm.btnExit.Text = "Cancel"
        Try
            ' Both ways of calling the exporter are run, the second with two -1 arguments, and
            ' each must write the same three columns.
            For Each bLinks As Boolean In {False, True}
                ' The answerer OKs the finishing message and records its text; disposing it stops
                ' its timer before the next pass.
                Using oDialogs As New DialogAnswerer
                    If bLinks Then oExporter.WriteDataGridViewToXLS_COM(oGrid, -1, -1) Else oExporter.WriteDataGridViewToXLS_COM(oGrid)
                    Assert.That(oDialogs.Texts, [Is].EqualTo({"Finished exporting to Excel."}))
                End Using
                Dim oSheet As Excel.Worksheet = NewestWorkbook().Sheets("1")
                Assert.That({Column(oSheet, 1), Column(oSheet, 2), Column(oSheet, 3)}, [Is].EqualTo({New String() {"Path and File Name", "/x/a.dgn"}, New String() {"Status", Nothing}, New String() {"Date", "today"}}))
            Next
        Finally
            ' Restored in Finally, so a failed assertion does not leave later tests with a Cancel
            ' button or an undisposed grid.
            oForm.btnExit.Text = "Exit"
            oGrid.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub ExportToExcel_OfAnEmptyList_SaysThereIsNothing()
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        ' With no rows, pressing export shows only the nothing-to-export message.
        Assert.That(Press(oForm.btnExportToExcelDragDrop), [Is].EqualTo({"There is nothing to export!"}))
    End Sub

    ''' <summary>
    ''' The Load File List tab set to read column A of sheet 1 from row 2 of the workbook, into a Zip
    ''' batch of one named Zip file.
    ''' </summary>
    Private Shared Function LoadFileListIntoZip(ByVal sWorkbook As String, ByVal sZipFolder As String) As Batch_DGN.Form1
        ' Row 2 is the start row, so a header in row 1, such as the one an export writes, is
        ' skipped.
        Dim oForm As Batch_DGN.Form1 = FilesTab("Load File List")
        oForm.txtReadDataFromFile.Text = sWorkbook
        oForm.txtReadSheetNumber.Text = "1"
        oForm.txtReadLookUpColumn.Text = "A"
        oForm.txtReadStartAtRow.Text = "2"
        oForm.optFileLocationInExcelLoadList.Checked = True
        oForm.optDuplicatesYes.Checked = True
        ' Index 2 of TabPrintConvertZip is the tab whose Zip settings follow; one file named list
        ' is made in the given folder.
        oForm.TabPrintConvertZip.SelectTab(2)
        oForm.radUseThisName.Checked = True
        oForm.txtZipFileName.Text = "list"
        ' The folder, though named with .zip, is a directory and must exist before the batch
        ' writes list.zip into it.
        Directory.CreateDirectory(sZipFolder)
        oForm.txtZipFileLocation.Text = sZipFolder
        Return oForm
    End Function

    <Test>
    Public Sub LoadFileList_ReadsTheExportedListIntoTheBatch()
        Dim sFiles() As String = TestSetup.MakeFiles("listed", "a.dgn", "b.dgn")
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        DropFiles(oForm.UserDGV_DragDrop.DataGridView1, sFiles)
        ' The export creates the workbook that is then read back as the file list.
        Press(oForm.btnExportToExcelDragDrop)
        Dim sWorkbook As String = NewestWorkbook().Name

        ' The workbook box is left empty here and filled through the Select Excel File dialog
        ' below.
        oForm = LoadFileListIntoZip("", Path.Combine(TestSetup.Folder, "listed.zip"))
        Dim sListed As String() = Nothing
        ' The answer reads the dialog's list of open workbooks and selects the one ending in the
        ' exported name; FindIndex gives -1 when none matches, leaving nothing selected.
        Press(oForm.btnSelectExcelFile, Sub(oFound)
                                            Dim oList As ListBox = oFound.Controls.OfType(Of ListBox)().First()
                                            sListed = oList.Items.Cast(Of String)().ToArray()
                                            oList.SelectedIndex = Array.FindIndex(sListed, Function(sItem) sItem.EndsWith(sWorkbook))
                                        End Sub)
        ' Items are listed with a path ending in a backslash and the name, while the box below
        ' receives only the name.
        Assert.That(sListed, Has.Some.EndsWith("\" & sWorkbook))
        Assert.That(oForm.txtReadDataFromFile.Text, [Is].EqualTo(sWorkbook))

        ' A run that starts cleanly shows no dialogs at all.
        Assert.That(Press(oForm.btnStartBatch), [Is].Empty)
        Assert.That(GridValues(oForm.UserDGV_BatchResults.DataGridView1, 1), [Is].EqualTo({"Zipped OK.", "Zipped OK."}))
        ' Both listed files end up in the one Zip file, found inside the folder named listed.zip.
        Assert.That(ZipEntries(Path.Combine(TestSetup.Folder, "listed.zip", "list.zip")), [Is].EquivalentTo({"a.dgn", "b.dgn"}))
    End Sub

    <Test>
    Public Sub LoadFileList_DropsDuplicates_AndFindsBareNamesInTheChosenFolder()
        Dim sFiles() As String = TestSetup.MakeFiles("bare", "a.dgn", "b.dgn")
        Dim oExcel As New Excel.Application
        ' Column B gets a header in row 1, then a.dgn, b.dgn and a repeated a.dgn in row 4.
        Dim oSheet As Excel.Worksheet = oExcel.Workbooks.Add().ActiveSheet
        oSheet.Cells(1, 2).Value = "Documents"
        oSheet.Cells(2, 2).Value = "a.dgn"
        oSheet.Cells(3, 2).Value = "b.dgn"
        oSheet.Cells(4, 2).Value = "a.dgn"

        Dim oForm As Batch_DGN.Form1 = LoadFileListIntoZip(oExcel.ActiveWorkbook.Name, Path.Combine(TestSetup.Folder, "bare.zip"))
        ' The column is given as the number 2, not a letter, and must still read column B.
        oForm.txtReadLookUpColumn.Text = "2"
        ' With duplicates refused, the repeated a.dgn in row 4 is dropped, leaving two results.
        oForm.optDuplicatesNo.Checked = True
        ' The cells hold bare names, so each is looked up in the chosen folder, and the results
        ' show the full paths in list order.
        oForm.optUseFolderLoadList.Checked = True
        oForm.txtUseFolderListTab.Text = Path.GetDirectoryName(sFiles(0))
        Assert.That(Press(oForm.btnStartBatch), [Is].Empty)
        Assert.That(GridValues(oForm.UserDGV_BatchResults.DataGridView1), [Is].EqualTo(sFiles))
        Assert.That(GridValues(oForm.UserDGV_BatchResults.DataGridView1, 1), [Is].EqualTo({"Zipped OK.", "Zipped OK."}))
    End Sub

    <Test>
    Public Sub LoadFileList_EachWrongEntry_ShowsItsMessageAndStartsNothing()
        ' One workbook is shared by all cases; each case breaks exactly one field of an otherwise
        ' valid setup.
        Dim oExcel As New Excel.Application
        Dim sWorkbook As String = oExcel.Workbooks.Add().Name
        Dim oCases As New Dictionary(Of String, Action(Of Batch_DGN.Form1)) From {
            {"Please select Excel file to read document list from!", Sub(oForm) oForm.txtReadDataFromFile.Text = ""},
            {"Please enter a numeric value for the 'Sheet Number' box!", Sub(oForm) oForm.txtReadSheetNumber.Text = "one"},
            {"Please enter a value greater than 0 for the sheet number!", Sub(oForm) oForm.txtReadSheetNumber.Text = "0"},
            {"Please fill the 'From Column' box!", Sub(oForm) oForm.txtReadLookUpColumn.Text = ""},
            {"Please enter a numeric value in the 'Start at Row' box!", Sub(oForm) oForm.txtReadStartAtRow.Text = ""},
            {"Please enter a value greater than 0 in the 'Start at Row' box!", Sub(oForm) oForm.txtReadStartAtRow.Text = "0"},
            {"Please select one of the two options for the file locations!", Sub(oForm) oForm.optFileLocationInExcelLoadList.Checked = False},
            {"Please select the folder where documents are located!", Sub(oForm)
                                                                         ' The folder option is chosen but its folder box is
                                                                         ' left empty.
                                                                         oForm.optUseFolderLoadList.Checked = True
                                                                         oForm.txtUseFolderListTab.Text = ""
                                                                     End Sub},
            {"The specified Excel file is not open: nobook.xls", Sub(oForm) oForm.txtReadDataFromFile.Text = "C:\lists\nobook.xls"},
            {"The specified sheet does not exits: 7", Sub(oForm) oForm.txtReadSheetNumber.Text = "7"}}
        For Each oCase In oCases
            ' A fresh setup per case keeps one case's broken field from leaking into the next.
            Dim oForm As Batch_DGN.Form1 = LoadFileListIntoZip(sWorkbook, Path.Combine(TestSetup.Folder, "wrong.zip"))
            ' The results source is cleared first, so a source still Nothing afterwards shows that
            ' no batch started.
            oForm.UserDGV_BatchResults.DataGridView1.DataSource = Nothing
            oCase.Value.Invoke(oForm)
            ' Exactly the case's message must be shown, and nothing else.
            Assert.That(Press(oForm.btnStartBatch), [Is].EqualTo({oCase.Key}))
            Assert.That(oForm.UserDGV_BatchResults.DataGridView1.DataSource, [Is].Null)
        Next
    End Sub

End Class
