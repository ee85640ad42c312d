Option Strict On
Option Explicit On

Imports System.IO
Imports Base
Imports Microsoft.VisualBasic.FileIO 'used for "RecycleBin.FileSystem.DeleteFile"
Imports Batch_DGN.clsPrint
Imports System.Collections.Generic


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub btnStartBatch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStartBatch.Click
        Dim ret As Int32 = 0
        Dim dtAllFiles As DataTable

        ' The trial check only runs while ReprocessButton is visible; InregClickuri is called
        ' before lZileramase is read, and below 1 the license form is shown and nothing runs.
        If ReprocessButton.Visible = True Then
            TrialLicense.InregClickuri()

            If TrialLicense.lZileramase < 1 Then
                Dim tf As New LicenseForm
                tf.ShowDialog()
                Exit Sub
            End If
        End If

        ' MicroStation is needed for print and convert, and for Active Document, which asks it for
        ' the open file name; only zipping a file list works without it.
        If Not (TabPrintConvertZip.SelectedTab.Text = "Zip" And TabFileSelection.SelectedTab.Text <> "Active Document") Then
            'check if USTATION is running.
            ret = m_cBatch.IsProcessRunning("ustation")

            If ret < 1 Then
                MsgBox("Please start MicroStation then try again!")
                Exit Sub
            End If
        End If

        UserDGV_BatchResults.DataGridView1.DataSource = Nothing
        m_lFilesFound = 0
        m_lFilesNotFound = 0

        'check the tab we are in.
        If TabFileSelection.SelectedTab.Text = "Drag and Drop" Then

            'verify if there are any files in the datagrid.
            If UserDGV_DragDrop.DataGridView1.RowCount = 0 Then
                MsgBox("The application is in drag and drop mode, but there are no files in the drag and drop file list.")
                Exit Sub
            Else
                'convert datagridview to datatable.
                m_cBatch.dtFiles = clsDataSetUtility.DgvToDt(UserDGV_DragDrop.DataGridView1)
            End If

        ElseIf TabFileSelection.SelectedTab.Text = "Load File List" Then

            If txtReadDataFromFile.Text = "" Then
                MsgBox("Please select Excel file to read document list from!")
                Exit Sub
            End If

            'check 'sheet number' are not empty or different to a number
            If Not IsNumeric(txtReadSheetNumber.Text) Then
                MsgBox("Please enter a numeric value for the 'Sheet Number' box!")
                txtReadSheetNumber.Focus()
                Exit Sub
            ElseIf CDbl(txtReadSheetNumber.Text) < 1 Then
                MsgBox("Please enter a value greater than 0 for the sheet number!")
                txtReadSheetNumber.Focus()
                Exit Sub
            End If

            'check 'read column' are not empty or different to letters
            If txtReadLookUpColumn.Text = "" Then
                MsgBox("Please fill the 'From Column' box!")
                txtReadLookUpColumn.Focus()
                Exit Sub
            End If

            'check 'start at row' are not empty or different to numbers
            If Not IsNumeric(txtReadStartAtRow.Text) Then
                MsgBox("Please enter a numeric value in the 'Start at Row' box!")
                txtReadStartAtRow.Focus()
                Exit Sub
            ElseIf CDbl(txtReadStartAtRow.Text) < 1 Then
                MsgBox("Please enter a value greater than 0 in the 'Start at Row' box!")
                txtReadStartAtRow.Focus()
                Exit Sub
            End If

            'check if exists file location is checked.
            If optFileLocationInExcelLoadList.Checked = False And optUseFolderLoadList.Checked = False Then
                MsgBox("Please select one of the two options for the file locations!")
                Exit Sub
            End If

            'check if use folder is checked.
            If Len(txtUseFolderListTab.Text) = 0 And optUseFolderLoadList.Checked = True Then
                MsgBox("Please select the folder where documents are located!")
                Exit Sub
            End If

            ' Nothing means an error message has already been shown.
            dtAllFiles = ReadCellsFromExcelFile()

            'if an error reading the file occurs, exit.
            If dtAllFiles Is Nothing Then
                Exit Sub
            Else
                m_cBatch.dtFiles = dtAllFiles
            End If

        ElseIf TabFileSelection.SelectedTab.Text = "Search Folder" Then

            'verify if there are any files in the datagrid.
            If UserDGV_SearchFolders.DataGridView1.RowCount = 0 Then
                MsgBox("The application is in Search Folder mode, but there are no files in the list.")
                Exit Sub
            Else
                'convert datagridview to datatable.
                m_cBatch.dtFiles = clsDataSetUtility.DgvToDt(UserDGV_SearchFolders.DataGridView1)
            End If

        ElseIf TabFileSelection.SelectedTab.Text = "Active Document" Then

            ' Uses the same column name that ReadCellsFromExcelFile gives its column, so the batch
            ' sees one layout from every source.
            Dim dtDocName As New DataTable
            dtDocName.Columns.Add("Path and File Name", GetType(String))
            dtDocName.Rows.Add(m_cBatch.GetActiveDGN_FullName)

            'found a case when no design file was found open so also it must check
            'for an empty string.
            If dtDocName.Rows(0).Item(0).ToString.Trim = "" Then
                Exit Sub
            End If

            m_cBatch.dtFiles = dtDocName

        End If

        'check the print or convert tab we are in.
        If TabPrintConvertZip.SelectedTab.Text = "Print" Then

            'check if selected a plotter or printer
            If lstPlotDevices.SelectedIndex = -1 Then
                lstPlotDevices.Focus()
                MsgBox("Please select printer or plotter!")
                Exit Sub
            ElseIf lstMediaSizes.SelectedIndex = -1 Then
                lstMediaSizes.Focus()
                MsgBox("Please select media size!")
                Exit Sub
            End If

            'check if scale or scale to fit is checked.
            'If neither scale nor scale to fit have been specified, then exit sub.
            If chkScaleToFit.Checked = False Then
                ' IsNumeric must pass before CInt, which would throw on text; fractional input is
                ' rounded, so "0.4" becomes 0 and is rejected.
                If Not IsNumeric(txtScale.Text) Then
                    txtScale.Focus()
                    MsgBox("Please enter print scale factor from 1 to 1000")
                    Exit Sub
                ElseIf Len(txtScale.Text) = 0 Then
                    txtScale.Focus()
                    MsgBox("Please enter print scale factor from 1 to 1000")
                    Exit Sub
                ElseIf CInt(txtScale.Text) < 1 Or CInt(txtScale.Text) > 1000 Then
                    txtScale.Focus()
                    MsgBox("Please enter print scale factor from 1 to 1000")
                    Exit Sub
                End If
            Else
                If Len(Me.txtScale.Text) = 0 Then
                    ' The scale box is disabled while scale to fit is on, so it is only given a
                    ' value here when empty and never left blank.
                    Me.txtScale.Text = "100"
                End If
            End If

            'Make empty box copies a value of 1
            If Len(txtNumberCopies.Text) < 1 Then txtNumberCopies.Text = "1"

        ElseIf TabPrintConvertZip.SelectedTab.Text = "Convert" Then

            'check if convert only one file type is checked
            If radUseFolderConvertion.Checked = True Then
                'check if the convert only one file type folder location is not empty
                If Len(Me.txtConvertedFileLocation.Text) < 1 Then
                    Me.txtConvertedFileLocation.Focus()
                    MsgBox("Please select converted file location.")
                    ' Opens the folder picker straight after the message, but the batch still
                    ' stops; Start must be clicked again.
                    btnSelectConvertedFileLocation_Click(Nothing, Nothing)
                    Exit Sub
                ElseIf Not Directory.Exists(Me.txtConvertedFileLocation.Text) Then
                    Me.txtConvertedFileLocation.Focus()
                    MsgBox("Folder does not exist! Please re-select converted file location.")
                    btnSelectConvertedFileLocation_Click(Nothing, Nothing)
                    Exit Sub
                End If
            End If

            'check if file type to convert to is checked
            If chkSaveToDWG.Checked = False And chkSaveToDXF.Checked = False And chkSaveToV7.Checked = False And chkSaveToV8.Checked = False Then
                MsgBox("You are in Convert mode but there is no file format selected to convert to.")
                Exit Sub
            End If

            'pass the selected convert to file options to the 'dgn to dxf conversion' object.
            m_cBatch.bSaveToDWG = chkSaveToDWG.Checked
            m_cBatch.bSaveToDXF = chkSaveToDXF.Checked
            m_cBatch.bSaveToV7 = chkSaveToV7.Checked
            m_cBatch.bSaveToV8 = chkSaveToV8.Checked

            'radio button to specify whether to convert to an initial file or to convert to a file selected location
            m_cBatch.bUseInitialFileLocationConvertion = radUseInitialFileLocationConvertion.Checked

            'used to specify path to save converted file to.
            m_cBatch.sConvertedFileLocation = clsUtil.Path_FixTrailingSeparator(txtConvertedFileLocation.Text, "")

        ElseIf TabPrintConvertZip.SelectedTab.Text = "Zip" Then

            'if button "This name:" is checked then check if the field next to it is not empty.
            If radUseThisName.Checked = True Then
                If Len(Me.txtZipFileName.Text) = 0 Then
                    Me.txtZipFileName.Focus()
                    MsgBox("Please enter the Zip file name.")
                    Exit Sub
                End If
            End If

            'if button "Zip folder location:" is checked then check if the folder path is not empty.
            If Len(Me.txtZipFileLocation.Text) < 1 Then
                Me.txtZipFileLocation.Focus()
                MsgBox("Please select Zip file location.")
                btnSelectZipFileLocation_Click(Nothing, Nothing)
                Exit Sub
            ElseIf txtZipFileLocation.Text.Trim = "\" OrElse Not Directory.Exists(Me.txtZipFileLocation.Text) Then
                Me.txtZipFileLocation.Focus()
                MsgBox("Folder does not exist! Please re-select Zip file location.")
                btnSelectZipFileLocation_Click(Nothing, Nothing)
                Exit Sub
            End If

            'fix path so it ends in \
            txtZipFileLocation.Text = clsUtil.Path_FixTrailingSeparator(txtZipFileLocation.Text)

            'pass the 'zip file name' to the zip object.
            m_cBatch.sZipFileName = txtZipFileName.Text

            'pass the 'zip individual files' radio button to the zip object.
            m_cBatch.bZipFilesIndividually = radZipFilesIndividually.Checked

            'pass the zip file location to the zip object.
            m_cBatch.sZipFileLocation = txtZipFileLocation.Text

        End If

        'clean up
        If TabPrintConvertZip.SelectedTab.Text = "Print" Then
            DeleteSplicedFiles() 'made this way so the function can be called outside of this class.
        End If

        'changed the way it was to this way.
        ToolStripStatusLabel1.ForeColor = Color.White
        ToolStripStatusLabel1.BackColor = Color.Red
        Cursor = Cursors.WaitCursor
        ToolStripStatusLabel1.Text = "Please wait!"
        ' The batch runs on the UI thread, so the status label is repainted now, before the long
        ' call blocks.
        Application.DoEvents()

        DisableInterface()

        ' Cancel and Exit share one button, and its text is the cancel signal: btnExit_Click turns
        ' "Cancel" back into "Exit", and RecursiveSearch stops as soon as it sees "Exit".
        btnExit.Enabled = True
        btnExit.Text = "Cancel"

        ' Switches to the results tab, index 1, while the batch runs.
        tabFilesSelection_BatchResults.SelectTab(1)

        m_cBatch.sPrinterName = Me.lstPlotDevices.Text
        m_cBatch.sPaperName = Me.lstMediaSizes.Text
        m_cBatch.m_cntrPrintModelOptions = Me.grpPrintModelOptions.Controls

        'and start the batch.
        If TabPrintConvertZip.SelectedTab.Text = "Print" Then
            ' These calls return only when the batch ends, and only then is the interface reset.
            m_cBatch.StartBatchPrint(UserDGV_BatchResults.DataGridView1, Me.TabFileSelection)
        ElseIf TabPrintConvertZip.SelectedTab.Text = "Convert" Then
            m_cBatch.StartBatchConvert(UserDGV_BatchResults.DataGridView1, Me.TabFileSelection)
        ElseIf TabPrintConvertZip.SelectedTab.Text = "Zip" Then
            m_cBatch.StartBatchZip(UserDGV_BatchResults.DataGridView1, Me.TabFileSelection)
        End If

        ResetsInterface()

        EnableInterface()

        ' EnableInterface enables every control, so these handlers are re-run to disable the
        ' print-only groups and the scale box again where the current choices require it.
        PrintConvert_Changed(Nothing, Nothing)
        chkScaleToFit_CheckedChanged(Nothing, Nothing)

        Me.Activate()

    End Sub

    Private Sub ResetsInterface()
        'restore screen to original state
        'reset ToolStripStatusLabel1's BackColor back to normal
        ToolStripStatusLabel1.BackColor = Color.LightGreen
        ' Restores the label to the default control text color after the red busy state.
        ToolStripStatusLabel1.ForeColor = Color.FromName(System.Windows.Forms.Control.DefaultForeColor.Name)
        Cursor = Cursors.Default
        ToolStripStatusLabel1.Text = "Ready"
        System.Windows.Forms.Application.DoEvents()

        btnExit.Text = "Exit"

    End Sub

    Private Sub btnExportToExcelDragDrop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToExcelDragDrop.Click
        'changed the way it was to this way.
        ToolStripStatusLabel1.ForeColor = Color.White
        ToolStripStatusLabel1.BackColor = Color.Red
        Cursor = Cursors.WaitCursor
        ToolStripStatusLabel1.Text = "Please wait!"
        Application.DoEvents()

        If UserDGV_DragDrop.DataGridView1.RowCount > 0 Then
            DisableInterface()
            btnExit.Enabled = True
            btnExit.Text = "Cancel"
            m_cDGV_to_XLS.WriteDataGridViewToXLS_COM(Me.UserDGV_DragDrop.DataGridView1)
            EnableInterface()
        Else
            MsgBox("There is nothing to export!")
        End If

        ResetsInterface()
    End Sub

    Private Sub btnSelectExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExcelFile.Click
        Dim ret As Int32
        Dim frmOpenExcelFoundFiles As FormFoundExelFiles

        'Check if excel is running, if it is attach to a running instance or run a new one.
        ret = m_cExcel.ConnectToExcel(True, True, True, True)

        'if excel is not running then exit;
        If ret <> 1 Then
            MsgBox("Excel is not running! Open an Excel file and try again.")
            Exit Sub
        Else

            'get all excel workbooks
            m_oAllWorkbooks = m_cExcel.GetAllWorkbooks
        End If

        frmOpenExcelFoundFiles = New FormFoundExelFiles
        frmOpenExcelFoundFiles.ShowDialog()

        ' The dialog returns the chosen workbook through its Tag; Nothing means no choice was
        ' made.
        If Not frmOpenExcelFoundFiles.Tag Is Nothing Then
            'get data sent from form.
            txtReadDataFromFile.Text = frmOpenExcelFoundFiles.Tag.ToString
        End If
        frmOpenExcelFoundFiles.Dispose()

        Activate()
    End Sub


    Private Sub optUseFolderLoadList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUseFolderLoadList.CheckedChanged
        If optUseFolderLoadList.Checked = True Then
            txtUseFolderListTab.Enabled = True
        Else
            txtUseFolderListTab.Enabled = False
        End If
    End Sub

    Private Sub btnSelectFolderListTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolderListTab.Click
        Dim ret As DialogResult

        FolderBrowserDialog1.ShowNewFolderButton = False
        If Len(txtUseFolderListTab.Text) <> 0 Then FolderBrowserDialog1.SelectedPath = txtUseFolderListTab.Text
        FolderBrowserDialog1.Description = "Select a Folder"
        ret = FolderBrowserDialog1.ShowDialog()
        If ret = Windows.Forms.DialogResult.OK Then
            txtUseFolderListTab.Text = FolderBrowserDialog1.SelectedPath
            txtUseFolderListTab.Text = clsUtil.Path_FixTrailingSeparator(FolderBrowserDialog1.SelectedPath)
        End If

    End Sub

    Private Function ReadCellsFromExcelFile() As DataTable
        Dim bRet As Boolean
        Dim dtColumnCells As DataTable

        Dim sLookInFileName As String = txtReadDataFromFile.Text
        ' Keeps only the text after the last backslash, because open workbooks are matched by file
        ' name; "C:\Lists\plans.xlsx" gives "plans.xlsx", and a name with no backslash is kept
        ' whole.
        sLookInFileName = Mid(sLookInFileName, InStrRev(sLookInFileName, "\", Len(sLookInFileName)) + 1)

        'Check if excel is running, if it is attach to a running instance or run a new one.
        If m_cExcel.ConnectToExcel(True, True, True, True) <> 1 Then
            MsgBox("Excel is not running! Open an Excel file and try again.")
            Return Nothing
        End If

        'Check to see if file is active.
        bRet = m_cExcel.GetWorkbookAndActiveSheet(sLookInFileName)
        'if file is not active
        If bRet = False Then
            MsgBox("The specified Excel file is not open: " & sLookInFileName)
            Return Nothing
        End If

        'check if sheet exists.
        bRet = m_cExcel.GetSheet(CShort(txtReadSheetNumber.Text))
        If bRet = False Then
            MsgBox("The specified sheet does not exits: " & txtReadSheetNumber.Text)
            Return Nothing
        End If

        'read data column in excel
        dtColumnCells = Nothing
        ' ReadColumn fills dtColumnCells through its argument; the column is then renamed to the
        ' name the batch expects.
        m_cExcel.ReadColumn(txtReadLookUpColumn.Text, dtColumnCells, CShort(txtReadStartAtRow.Text))
        dtColumnCells.Columns(0).ColumnName = "Path and File Name"

        'if the list holds bare file names then put the chosen folder before each of them.
        If optUseFolderLoadList.Checked = True Then
            For Each drFile As DataRow In dtColumnCells.Rows
                drFile(0) = clsUtil.Path_FixTrailingSeparator(txtUseFolderListTab.Text) & drFile(0).ToString
            Next
        End If

        'if remove duplicates is selected then remove any duplicate rows from datatable before sending it to the batch.
        If optDuplicatesYes.Checked = False Then
            dtColumnCells = dtColumnCells.DefaultView.ToTable(True, dtColumnCells.Columns(0).ColumnName)
        End If

        Return dtColumnCells
    End Function
    Private Sub btnSelectFolderSearchFoldersTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder_SearchFoldersTab.Click
        Dim ret As DialogResult


        DisableInterface()
        btnExit.Enabled = True
        btnExit.Text = "Cancel"

        ' Slot 0 is always left empty and found files are appended from index 1, so 3 files give a
        ' length of 4 with names in 1 to 3; the empty check and the loop below rely on this.
        ReDim m_sAllFileNames(0)

        FolderBrowserDialog1.ShowNewFolderButton = False
        If Len(txtSelectFolder_SearchFoldersTab.Text) <> 0 Then FolderBrowserDialog1.SelectedPath = txtSelectFolder_SearchFoldersTab.Text
        FolderBrowserDialog1.Description = "Select a Folder"
        ret = FolderBrowserDialog1.ShowDialog()
        ' Any result other than Cancel starts the search.
        If ret <> Windows.Forms.DialogResult.Cancel Then

            'changed the way it was to this way.
            ToolStripStatusLabel1.ForeColor = Color.White
            ToolStripStatusLabel1.BackColor = Color.Red
            Cursor = Cursors.WaitCursor
            ToolStripStatusLabel1.Text = "Please wait!"
            Application.DoEvents()

            txtSelectFolder_SearchFoldersTab.Text = clsUtil.Path_FixTrailingSeparator(FolderBrowserDialog1.SelectedPath)
            ' Directory.GetFiles with a three-letter extension pattern also matches longer
            ' extensions, so "*.dgn" also picks up names such as "x.dgnlib".
            RecursiveSearch(txtSelectFolder_SearchFoldersTab.Text, "*.dgn", m_sAllFileNames)

            If m_sAllFileNames.Length = 1 And m_sAllFileNames(0) = Nothing Then
                MsgBox("No MicroStation documents found in the specified folder.")
            Else
                For i As Int32 = 1 To m_sAllFileNames.Length - 1
                    ' Rows are appended to the existing list, so searching the same folder twice
                    ' lists its files twice.
                    UserDGV_SearchFolders.DataGridView1.Rows.Add(m_sAllFileNames(i))
                Next
            End If
        End If

        ResetsInterface()

        EnableInterface()

        UserDGV_SearchFolders.DataGridView1.ClearSelection()
    End Sub
    Private Sub btnSelectFiles_SearchFoldersTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFiles_SearchFoldersTab.Click
        Dim sFiles As String() = Nothing
        Dim sFileName As String
        Dim FileInfo As FileInfo

        OpenFileDialog1.Title = "Select one or more files. Use Ctrl or Shift keys for multiple selections."
        OpenFileDialog1.Filter = "*.dgn|*.dgn|*.*|*.*"
        OpenFileDialog1.FileName = ""
        If Len(txtSelectFiles_SearchFoldersTab.Text) <> 0 Then OpenFileDialog1.InitialDirectory = txtSelectFiles_SearchFoldersTab.Text
        OpenFileDialog1.Multiselect = True

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            sFiles = OpenFileDialog1.FileNames
            For i As Int32 = 0 To sFiles.Length - 1
                sFileName = sFiles(i)
                UserDGV_SearchFolders.DataGridView1.Rows.Add(sFileName)
            Next i

            'get the folder of the first selected file and put it in the textbox, ending in a separator.
            FileInfo = New FileInfo(sFiles(0))

            txtSelectFiles_SearchFoldersTab.Text = clsUtil.Path_FixTrailingSeparator(FileInfo.DirectoryName)

        End If

        UserDGV_SearchFolders.DataGridView1.ClearSelection()
    End Sub
    Private Sub btnExportToExcelSearchFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToExcelSearchFolders.Click
        'changed the way it was to this way.
        ToolStripStatusLabel1.ForeColor = Color.White
        ToolStripStatusLabel1.BackColor = Color.Red
        Cursor = Cursors.WaitCursor
        ToolStripStatusLabel1.Text = "Please wait!"
        Application.DoEvents()

        If UserDGV_SearchFolders.DataGridView1.RowCount > 0 Then
            DisableInterface()
            btnExit.Enabled = True
            btnExit.Text = "Cancel"
            m_cDGV_to_XLS.WriteDataGridViewToXLS_COM(Me.UserDGV_SearchFolders.DataGridView1)
            EnableInterface()
        Else
            MsgBox("There is nothing to export!")
        End If

        ResetsInterface()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The Batch Results list is exported as its twins on the file selection tabs are.
        ToolStripStatusLabel1.ForeColor = Color.White
        ToolStripStatusLabel1.BackColor = Color.Red
        Cursor = Cursors.WaitCursor
        ToolStripStatusLabel1.Text = "Please wait!"
        Application.DoEvents()

        If UserDGV_BatchResults.DataGridView1.RowCount > 0 Then
            DisableInterface()
            btnExit.Enabled = True
            btnExit.Text = "Cancel"
            m_cDGV_to_XLS.WriteDataGridViewToXLS_COM(Me.UserDGV_BatchResults.DataGridView1)
            EnableInterface()
        Else
            MsgBox("There is nothing to export!")
        End If

        ResetsInterface()
    End Sub

    Private Sub RecursiveSearch(ByVal sPath As String, ByVal strPattern As String, ByRef sAllFileNames As String())
        Dim sDirs As String()
        Dim sFiles As String()
        Dim NewFiles As clsFileInfoEx = Nothing
        Dim fi As FileInfo = Nothing


        ' Lets a Cancel click be handled between folders; once the button reads "Exit", every
        ' pending level of the recursion returns at once.
        Application.DoEvents()

        If btnExit.Text = "Exit" Then Exit Sub

        ' Any error while listing a folder, such as denied access, silently skips that folder and
        ' all its subfolders; files already collected from other folders are kept.
        Try
            sDirs = Directory.GetDirectories(sPath)
            sFiles = Directory.GetFiles(sPath, strPattern)

            For Each Foundfile As String In sFiles
                NewFiles = New clsFileInfoEx(Foundfile)
                fi = NewFiles.FileInfo

                ' Grows the array by one slot per file, copying it each time, so the last index is
                ' always the new file.
                ReDim Preserve sAllFileNames(0 To sAllFileNames.Length)
                sAllFileNames(sAllFileNames.Length - 1) = fi.DirectoryName & "\" & fi.Name
            Next

            If chkUseSubFolders.CheckState = CheckState.Checked Then
                For Each FoundDir As String In sDirs
                    RecursiveSearch(FoundDir, strPattern, sAllFileNames)
                Next
            End If
        Catch
        End Try

    End Sub

    Private Sub dgvSearchFolders_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles UserDGV_SearchFolders.DataGridView_CellContentClick
        ' Header clicks give index -1 and are ignored.
        If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
            Try
                ' Opens the file with its associated program; any failure is ignored.
                System.Diagnostics.Process.Start(UserDGV_SearchFolders.DataGridView1.Rows(e.RowIndex).Cells(0).Value.ToString)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub dgvFileList_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles UserDGV_DragDrop.DataGridView_CellDoubleClick, UserDGV_SearchFolders.DataGridView_CellDoubleClick
        ' As the tooltips say, a double click removes that one item from the list.
        If e.RowIndex >= 0 Then
            DirectCast(sender, DataGridView).Rows.RemoveAt(e.RowIndex)
        End If
    End Sub

    Private Sub Spooling()
        Dim iCopies As Int32

        If File.Exists(m_sSpoolPath & m_sSplicedFileName) Then
            iCopies = 1
            ' A file the printer did not take is kept.
            If SendFileToPrinter(Me.lstPlotDevices.Text, m_sSpoolPath & m_sSplicedFileName, iCopies) = False Then Exit Sub

            ' Forces finalization so handles held by released objects are freed before the spool
            ' file is deleted.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            File.Delete(m_sSpoolPath & m_sSplicedFileName)
        Else
            ' A missing plot file is reported to the caller as an exception.
            Throw New Exception("Error! Plot file not found. Verify that the selected plotter functions correctly.")
        End If
    End Sub

    Private Sub btnExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnExit.Click
        ' Cancel only re-enables the form and flips the text; running work notices the change
        ' through the button text.
        If btnExit.Text = "Cancel" Then
            EnableInterface()
            btnExit.Text = "Exit"
        Else
            Application.Exit()
        End If
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Form settings are saved on every close, including through Exit.
        m_cMainFormSettings.SaveFormSettings(Me)
        GC.Collect()
        clsLogToFile.WriteToErrorLog(clsLogToFile.Title.EndProg)
    End Sub


    Private Sub DisableInterface()
        Dim cnt As Control

        For Each cnt In Controls
            ' Only direct children of the form are visited; a disabled GroupBox also disables its
            ' contents, but controls inside a tab control keep their state.
            If TypeOf cnt Is Button Or TypeOf cnt Is ListBox Or TypeOf cnt Is TextBox Or TypeOf cnt Is CheckBox Or TypeOf cnt Is DataGridView Or TypeOf cnt Is GroupBox Then
                cnt.Enabled = False
            End If
        Next

        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub EnableInterface()
        Dim cnt As Control

        btnExit.Tag = "Exit"

        For Each cnt In Controls
            ' Enables every direct child regardless of type, unlike DisableInterface, which only
            ' touches the listed types.
            cnt.Enabled = True
        Next

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub dgvDragDrop_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles UserDGV_DragDrop.DataGridView_CellContentClick
        If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
            Try
                System.Diagnostics.Process.Start(UserDGV_DragDrop.DataGridView1.Rows(e.RowIndex).Cells(0).Value.ToString)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Image1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Image1.Click
        Process.Start("http://www.productvendor.example")
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Process.Start("http://www.productvendor.example")
    End Sub

    Private Sub PrintConvert_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPrintConvertZip.SelectedIndexChanged
        ' If Print tab is selected then enable print option.
        If TabPrintConvertZip.SelectedTab.Text = "Print" Then
            lstPlotDevices.Enabled = True
            grpPrintModelOptions.Enabled = True
            GroupBox6.Enabled = True
            GroupBox7.Enabled = True
            GroupBox8.Enabled = True
        Else
            grpPrintModelOptions.Enabled = False
            GroupBox6.Enabled = False
            GroupBox7.Enabled = False
            GroupBox8.Enabled = False
        End If
    End Sub

    Private Sub chkScaleToFit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScaleToFit.CheckedChanged
        ' Disabled whenever scale to fit is on, because the typed scale is not used then.
        Me.txtScale.Enabled = Not (Me.chkScaleToFit.Checked)
    End Sub

End Class
