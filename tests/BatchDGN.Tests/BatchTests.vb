''' <summary>
''' Print, Convert, Zip and Active Document batches started with Start Batch, with the ustation
''' stand-in running and the stand-in plotter queue of CUPS.
''' </summary>
<TestFixture>
Public Class BatchTests
    ''' <summary>
    ''' The process started by StartMicroStation, or Nothing when none runs. It is kept across the
    ''' fixture's tests, so a process started with a design file keeps running into later tests
    ''' until something stops it.
    ''' </summary>
    Private m_oUstation As Process

    ''' <summary>
    ''' Starts the ustation stand-in, with the design file given as its active design file.
    ''' </summary>
    Private Sub StartMicroStation(Optional ByVal sDesignFile As String = "")
        ' Any earlier process is killed first, so only one instance runs and the new one really
        ' opens the design file given.
        StopMicroStation()
        ' The program is found by walking five folders up from the test output directory, so it
        ' resolves only while the tests run from their usual build folder.
        Dim sProgram As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..", "..", "stubs", "ustation", "bin", "Debug", "net48", "ustation")
        ' The path is quoted so a design file whose path has spaces reaches the program as one
        ' argument; an empty name passes no argument at all. Standard output is redirected so the
        ' next line can read from it.
        m_oUstation = Process.Start(New ProcessStartInfo(sProgram, If(sDesignFile = "", "", """" & sDesignFile & """")) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the process writes its first line, so the test goes on only after that
        ' output and not while the process is still starting.
        m_oUstation.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' Runs once after the fixture, but StartMicroStation and the last check case also call it
    ''' directly. WaitForExit after Kill makes sure the old process is gone before a new one starts,
    ''' and resetting the field to Nothing is what lets MicroStationRuns see that it must start
    ''' another.
    ''' </summary>
    <OneTimeTearDown>
    Public Sub StopMicroStation()
        If m_oUstation IsNot Nothing Then
            m_oUstation.Kill()
            m_oUstation.WaitForExit()
            m_oUstation = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs before every test and starts the process, with no design file, only when none is
    ''' running, for example after a test ended by calling StopMicroStation.
    ''' </summary>
    <SetUp>
    Public Sub MicroStationRuns()
        If m_oUstation Is Nothing Then StartMicroStation()
    End Sub

    ''' <summary>
    ''' Builds a form on the Drag and Drop file list with a complete, valid set of print options, so
    ''' each test changes only the setting it checks. With no files given, nothing is dropped, as
    ''' the active document tests need.
    ''' </summary>
    Private Shared Function PrintTab(ByVal ParamArray sFiles() As String) As Batch_DGN.Form1
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        If sFiles.Length > 0 Then DropFiles(oForm.UserDGV_DragDrop.DataGridView1, sFiles)
        ' Clearing the results grid first lets tests assert that its DataSource is still Nothing,
        ' meaning the batch wrote no rows.
        oForm.UserDGV_BatchResults.DataGridView1.DataSource = Nothing
        oForm.TabPrintConvertZip.SelectTab(0)
        oForm.lstPlotDevices.SelectedItem = "Plotter"
        oForm.lstMediaSizes.SelectedIndex = 0
        oForm.chkScaleToFit.Checked = True
        oForm.Option25.Checked = True
        Return oForm
    End Function

    ''' <summary>
    ''' Presses Start Batch; returns the key-ins that MicroStation was sent and, in sDialogs, the
    ''' texts of the dialogs shown.
    ''' </summary>
    Private Shared Function RunBatch(ByVal oForm As Batch_DGN.Form1, Optional ByRef sDialogs As List(Of String) = Nothing, Optional ByVal oAnswers() As Action(Of Form) = Nothing) As String()
        ' A ByRef parameter cannot be used inside a lambda in Visual Basic, so the dialog texts
        ' are caught in this local and copied into sDialogs afterwards.
        Dim sShown As List(Of String) = Nothing
        ' With no answers given, an empty array is passed, so Press always receives an array.
        RunBatch = Keyins(Sub() sShown = Press(oForm.btnStartBatch, If(oAnswers, New Action(Of Form)() {})))
        sDialogs = sShown
    End Function

    ''' <summary>
    ''' Runs the code given; returns the key-ins that MicroStation was sent meanwhile.
    ''' </summary>
    Private Shared Function Keyins(ByVal oRun As Action) As String()
        ' Every line written to the console while oRun runs is caught here; key-ins are recognised
        ' by their "keyin: " prefix.
        Dim oKeyins As New StringWriter
        Dim oConsole As TextWriter = Console.Out
        Console.SetOut(oKeyins)
        Try
            oRun()
        Finally
            ' Restoring the console in Finally keeps a failing run from leaving later output
            ' redirected into this writer.
            Console.SetOut(oConsole)
        End Try
        ' Splits on line feeds, drops blank lines and every line without the prefix, then removes
        ' the 7 prefix characters, so "keyin: print execute " becomes "print execute ".
        Return oKeyins.ToString.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(sLine) sLine.StartsWith("keyin: ")).Select(Function(sLine) sLine.Substring(7)).ToArray()
    End Function

    ''' <summary>
    ''' Column 1 holds each file's status and is the default. Column 0 holds the file paths, as the
    ''' active document test compares it with sFiles.
    ''' </summary>
    Private Shared Function Results(ByVal oForm As Batch_DGN.Form1, Optional ByVal iColumn As Integer = 1) As String()
        Return GridValues(oForm.UserDGV_BatchResults.DataGridView1, iColumn)
    End Function

    <Test>
    Public Sub Print_SendsThePrintKeyinsForEachFile_AndReportsEachFile()
        Dim sFiles() As String = TestSetup.MakeFiles("print", "a.dgn", "b.dgn")
        ' The missing file sits between two real ones, to show that a failure on one file neither
        ' stops the batch nor shifts the rows after it.
        Dim oForm As Batch_DGN.Form1 = PrintTab(sFiles(0), Path.Combine(TestSetup.Folder, "print", "missing.dgn"), sFiles(1))
        ' The paper name is read before the batch, because the print key-ins are expected to carry
        ' the name selected at this point.
        Dim sPaper As String = oForm.lstMediaSizes.Text
        Dim sDialogs As List(Of String) = Nothing
        Dim sKeyins() As String = RunBatch(oForm, sDialogs)

        Assert.That(sDialogs, [Is].Empty)
        ' The key-ins expected for one file with PrintTab's settings. Only two copies are expected
        ' for three listed files, because the missing file sends nothing.
        Dim sOneFile() As String = {"print printername Plotter", "print papername " & sPaper, "FIT VIEW EXTENDED 1", "PRINT PAINTPREVIEW", "print boundary fit all", "PRINT MAXIMIZE", "print execute "}
        Assert.That(sKeyins, [Is].EqualTo(sOneFile.Concat(sOneFile)))
        Assert.That(Results(oForm), [Is].EqualTo({"Printed OK.", "File not found.", "Printed OK."}))
        ' Column 2 must hold a value on every row, the missing file's row included.
        Assert.That(Results(oForm, 2), Has.None.Empty)
        ' The last file printed stays open as the active design file after the batch.
        Assert.That(New MicroStationDGN.ApplicationClass().ActiveDesignFile.FullName, [Is].EqualTo(sFiles(1)))
        ' After the batch the form switches to its second tab, index 1, which holds the results.
        Assert.That(oForm.tabFilesSelection_BatchResults.SelectedIndex, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub Print_WithoutFitView_PrintsTheActiveModelOnly()
        Dim sFiles() As String = TestSetup.MakeFiles("printactive", "a.dgn")
        Dim oForm As Batch_DGN.Form1 = PrintTab(sFiles)
        ' Turning off scale to fit and choosing Option21 leaves only the printer, paper and
        ' execute key-ins, with no fit, preview, boundary or maximize steps.
        oForm.chkScaleToFit.Checked = False
        oForm.txtScale.Text = "100"
        oForm.Option21.Checked = True
        Dim sKeyins() As String = RunBatch(oForm)
        Assert.That(sKeyins, [Is].EqualTo({"print printername Plotter", "print papername " & oForm.lstMediaSizes.Text, "print execute "}))
        Assert.That(Results(oForm), [Is].EqualTo({"Printed OK."}))
    End Sub

    <Test>
    Public Sub FencePrint_OfAModelWithoutAFence_AsksForOneAndPrintsNothing()
        Dim sFiles() As String = TestSetup.MakeFiles("fence", "a.dgn")
        ' Calls the MicroStation class directly instead of going through the form; both attaching
        ' and opening must succeed before FencePrint can be checked.
        Dim oMicroStation As New Batch_DGN.clsMicroStation
        Assert.That(oMicroStation.StartOrAttach() AndAlso oMicroStation.OpenDesignFile(sFiles(0)), [Is].True)
        ' The answerer collects the text of each dialog shown while it is alive, and disposing it
        ' at End Using ends that.
        Using oDialogs As New DialogAnswerer
            Assert.That(Keyins(Sub() oMicroStation.FencePrint()), [Is].Empty)
            Assert.That(oDialogs.Texts, [Is].EqualTo({"Please Place a Fence Before Printing - 1"}))
        End Using
    End Sub

    <Test>
    Public Sub PrintGraphics_TurnsThePageForAWideImage_FitsTheImageInTheMargins_AndLeavesTheDocument()
        Dim sImage As String = Path.Combine(TestSetup.Folder, "wide.png")
        ' A solid black image of 2000 by 500 pixels at 100 dpi measures 20 by 5 inches, four times
        ' wider than it is tall.
        Using oImage As New Drawing.Bitmap(2000, 500)
            oImage.SetResolution(100, 100)
            Using oGraphics As Drawing.Graphics = Drawing.Graphics.FromImage(oImage)
                oGraphics.Clear(Drawing.Color.Black)
            End Using
            oImage.Save(sImage)
        End Using
        ' The page is drawn into a preview instead of going to the plotter.
        Dim oController As Drawing.Printing.PrintController = Batch_DGN.clsPrint.PrintDocument1.PrintController
        ' PrintDocument1 is reached through the class itself, so it is one object that every test
        ' uses. Its controller is saved and put back in Finally, so that later prints are not left
        ' drawing into this preview.
        Dim oPreview As New Drawing.Printing.PreviewPrintController
        Batch_DGN.clsPrint.PrintDocument1.PrintController = oPreview
        Dim oPage As Drawing.Bitmap
        Try
            Assert.That(Batch_DGN.clsPrint.PrintGraphics(sImage, "Plotter", "Letter", False), [Is].True)
            ' A wide image on a landscape page, 9 by 6.5 inches inside the margins: 9 by 2.25 inches.
            oPage = CType(oPreview.GetPreviewPageInfo().Single().Image, Drawing.Bitmap)
            ' One point inside the drawn image is sampled and must be black, and one outside it
            ' must stay white.
            Assert.That(oPage.GetPixel(700, 100).ToArgb, [Is].EqualTo(Drawing.Color.Black.ToArgb))
            Assert.That(oPage.GetPixel(100, 300).ToArgb, [Is].EqualTo(Drawing.Color.White.ToArgb))
            ' A print that fails leaves no drawing behind on the document: the next page is blank.
            Assert.That(Batch_DGN.clsPrint.PrintGraphics(sImage, "No such printer", "Letter", False), [Is].False)
            Batch_DGN.clsPrint.PrintDocument1.PrinterSettings.PrinterName = "Plotter"
            ' Printing the same document directly, to a valid printer, shows what the failed call
            ' left attached to it.
            Batch_DGN.clsPrint.PrintDocument1.Print()
            oPage = CType(oPreview.GetPreviewPageInfo().Single().Image, Drawing.Bitmap)
            Assert.That(oPage.GetPixel(100, 100).ToArgb, [Is].EqualTo(Drawing.Color.White.ToArgb))
        Finally
            Batch_DGN.clsPrint.PrintDocument1.PrintController = oController
        End Try
    End Sub

    <Test>
    Public Sub Convert_ExportsEachFormat_BesideTheSourceOrIntoTheChosenFolder()
        Dim sFiles() As String = TestSetup.MakeFiles("convert", "a.dgn")
        Dim sOut As String = Path.Combine(TestSetup.Folder, "converted")
        Directory.CreateDirectory(sOut)
        Dim sSource As String = Path.Combine(TestSetup.Folder, "convert", "a")
        Dim sTarget As String = Path.Combine(sOut, "a")
        ' The loop runs twice on fresh forms: the empty folder means "beside the source" and sOut
        ' means "into the chosen folder". Both radio buttons are set explicitly each time.
        For Each sFolder As String In {"", sOut}
            Dim oForm As Batch_DGN.Form1 = PrintTab(sFiles)
            oForm.TabPrintConvertZip.SelectTab(1)
            oForm.chkSaveToDWG.Checked = True
            oForm.chkSaveToDXF.Checked = True
            oForm.chkSaveToV7.Checked = True
            oForm.chkSaveToV8.Checked = True
            oForm.radUseFolderConvertion.Checked = sFolder <> ""
            oForm.radUseInitialFileLocationConvertion.Checked = sFolder = ""
            oForm.txtConvertedFileLocation.Text = sFolder
            ' The export paths are the source path without its extension. For convert\a.dgn beside
            ' the source, the v7 export goes to "<Folder>\convert\a_v7", while DWG and DXF use
            ' "<Folder>\convert\a" unchanged.
            Dim sExpected As String = If(sFolder = "", sSource, sTarget)
            Assert.That(RunBatch(oForm), [Is].EqualTo({"export dwg " & sExpected, "export dxf " & sExpected, "export v7 " & sExpected & "_v7", "export v8 " & sExpected & "_v8"}))
            Assert.That(Results(oForm), [Is].EqualTo({"Converted OK."}))
        Next
    End Sub

    ''' <summary>
    ''' Builds on PrintTab's valid form, then selects the zip tab, index 2. The folder is created
    ''' first so the zip location check before the batch passes.
    ''' </summary>
    Private Shared Function ZipTab(ByVal sFolder As String, ByVal ParamArray sFiles() As String) As Batch_DGN.Form1
        Dim oForm As Batch_DGN.Form1 = PrintTab(sFiles)
        oForm.TabPrintConvertZip.SelectTab(2)
        Directory.CreateDirectory(sFolder)
        oForm.txtZipFileLocation.Text = sFolder
        Return oForm
    End Function

    <Test>
    Public Sub Zip_EachFileIntoItsOwnZip_OrAllIntoOneNamedZip()
        Dim sFiles() As String = TestSetup.MakeFiles("zip", "a.dgn", "b.dgn")
        Dim sOut As String = Path.Combine(TestSetup.Folder, "zipped")
        Dim oForm As Batch_DGN.Form1 = ZipTab(sOut, sFiles(0), Path.Combine(TestSetup.Folder, "zip", "missing.dgn"), sFiles(1))
        oForm.radZipFilesIndividually.Checked = True
        ' Zipping sends no key-ins to MicroStation at all.
        Assert.That(RunBatch(oForm), [Is].Empty)
        ' The missing file is reported with its own message and, as the next lines show, gets no
        ' zip of its own.
        Assert.That(Results(oForm), [Is].EqualTo({"Zipped OK.", "File Not Found", "Zipped OK."}))
        Assert.That(ZipEntries(Path.Combine(sOut, "a.zip")), [Is].EqualTo({"a.dgn"}))
        Assert.That(ZipEntries(Path.Combine(sOut, "b.zip")), [Is].EqualTo({"b.dgn"}))
        Assert.That(File.Exists(Path.Combine(sOut, "missing.zip")), [Is].False)
        ' Zipping again after a call that stopped at a missing file zips only the new call's files.
        Dim oZip As New Batch_DGN.clsIonicZip
        Assert.That(oZip.DoZip({sFiles(0), Path.Combine(TestSetup.Folder, "zip", "missing.dgn")}, Path.Combine(sOut, "stopped.zip")), [Is].EqualTo("File Not Found"))
        Assert.That(oZip.DoZip({sFiles(1)}, Path.Combine(sOut, "again.zip")), [Is].Empty)
        Assert.That(ZipEntries(Path.Combine(sOut, "again.zip")), [Is].EqualTo({"b.dgn"}))

        ' A new form zips both existing files into one named archive in the same folder. A result
        ' row is still written for each file.
        oForm = ZipTab(sOut, sFiles)
        oForm.radUseThisName.Checked = True
        oForm.txtZipFileName.Text = "all"
        RunBatch(oForm)
        Assert.That(Results(oForm), [Is].EqualTo({"Zipped OK.", "Zipped OK."}))
        ' EquivalentTo ignores order, since only the set of entries in all.zip is checked.
        Assert.That(ZipEntries(Path.Combine(sOut, "all.zip")), [Is].EquivalentTo({"a.dgn", "b.dgn"}))
    End Sub

    <Test>
    Public Sub ActiveDocument_PrintsTheDesignFileOpenInMicroStation()
        Dim sFiles() As String = TestSetup.MakeFiles("active", "open.dgn")
        ' Restarts the process with the file open, replacing whatever an earlier test left
        ' running.
        StartMicroStation(sFiles(0))
        ' No files are dropped: in this mode the file list comes only from the design file open in
        ' MicroStation.
        Dim oForm As Batch_DGN.Form1 = PrintTab()
        ' Index 3 of TabFileSelection is the mode this test's name calls Active Document.
        oForm.TabFileSelection.SelectTab(3)
        Dim sKeyins() As String = RunBatch(oForm)
        Assert.That(sKeyins.Last(), [Is].EqualTo("print execute "))
        ' Exactly one row is written, and it names the open design file.
        Assert.That(Results(oForm, 0), [Is].EqualTo(sFiles))
        Assert.That(Results(oForm), [Is].EqualTo({"Printed OK."}))
    End Sub

    <Test>
    Public Sub ActiveDocument_WithNoActiveDesignFile_RunsNothing()
        ' Restarts with no design file, so nothing open from an earlier test can be picked up.
        StartMicroStation()
        Dim oForm As Batch_DGN.Form1 = PrintTab()
        oForm.TabFileSelection.SelectTab(3)
        Dim sDialogs As List(Of String) = Nothing
        Assert.That(RunBatch(oForm, sDialogs), [Is].Empty)
        Assert.That(sDialogs, [Is].EqualTo({"No design file is active!"}))
        ' With no active design file, the results grid is never given a DataSource.
        Assert.That(oForm.UserDGV_BatchResults.DataGridView1.DataSource, [Is].Null)
    End Sub

    <Test>
    Public Sub Cancel_StopsTheBatchBeforeTheNextFile_AndRestoresTheForm()
        Dim sFiles() As String = TestSetup.MakeFiles("cancelled", "a.dgn", "b.dgn", "c.dgn")
        Dim oForm As Batch_DGN.Form1 = PrintTab(sFiles)
        Dim sButtonDuringBatch As String = ""
        ' When a row's status is first about to become "Printed OK.", this handler records the
        ' button's caption and clicks it, in the middle of the batch. Checking sButtonDuringBatch
        ' makes the click happen only once.
        Dim oCancel As DataColumnChangeEventHandler =
            Sub(sender, e)
                If CStr(e.ProposedValue) = "Printed OK." AndAlso sButtonDuringBatch = "" Then
                    sButtonDuringBatch = oForm.btnExit.Text
                    oForm.btnExit.PerformClick()
                End If
            End Sub
        ' The batch gives the results grid a new DataTable, so the cancel handler is hooked onto
        ' each table as it is assigned. ColumnChanging then fires before each status value is
        ' stored.
        Dim oWatch As EventHandler = Sub(sender, e)
                                         Dim dtFiles As DataTable = TryCast(oForm.UserDGV_BatchResults.DataGridView1.DataSource, DataTable)
                                         If dtFiles IsNot Nothing Then AddHandler dtFiles.ColumnChanging, oCancel
                                     End Sub
        AddHandler oForm.UserDGV_BatchResults.DataGridView1.DataSourceChanged, oWatch
        Try
            RunBatch(oForm)
        Finally
            ' Removed in Finally so the watcher does not outlive this batch, even when RunBatch
            ' throws.
            RemoveHandler oForm.UserDGV_BatchResults.DataGridView1.DataSourceChanged, oWatch
        End Try
        Assert.That(sButtonDuringBatch, [Is].EqualTo("Cancel"))
        ' The first file finished before the cancel took effect; the other two never started and
        ' keep their initial status.
        Assert.That(Results(oForm), [Is].EqualTo({"Printed OK.", "Pending.", "Pending."}))
        Assert.That(oForm.btnExit.Text, [Is].EqualTo("Exit"))
        ' After cancelling, the caption returns to Exit and the controls disabled during the batch
        ' are enabled again. txtScale stays disabled, matching chkScaleToFit, which PrintTab
        ' leaves checked.
        Assert.That(oForm.btnStartBatch.Enabled AndAlso oForm.grpPrintModelOptions.Enabled, [Is].True)
        Assert.That(oForm.txtScale.Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub ChecksBeforeABatch_EachShowItsMessageAndRunNothing()
        Dim sFiles() As String = TestSetup.MakeFiles("checks", "a.dgn")
        Dim sMissing As String = Path.Combine(TestSetup.Folder, "no such folder")
        ' The message is answered OK and the folder dialog that may follow it Cancel.
        Dim oAnswers() As Action(Of Form) = {Sub(oMessage) oMessage.DialogResult = DialogResult.OK, Sub(oFolder) oFolder.DialogResult = DialogResult.Cancel}
        ' Each case pairs the dialog texts expected with one change that breaks a single check on
        ' an otherwise valid form. For example, a scale of 1001 is just above the allowed range of
        ' 1 to 1000.
        Dim oCases As New List(Of Tuple(Of String(), Action(Of Batch_DGN.Form1))) From {
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please select printer or plotter!"}, Sub(oForm) oForm.lstPlotDevices.SelectedIndex = -1),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please select media size!"}, Sub(oForm) oForm.lstMediaSizes.SelectedIndex = -1),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please enter print scale factor from 1 to 1000"}, Sub(oForm)
                                                                                                                        oForm.chkScaleToFit.Checked = False
                                                                                                                        oForm.txtScale.Text = "1001"
                                                                                                                    End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"You are in Convert mode but there is no file format selected to convert to."}, Sub(oForm)
                                                                                                                                                        oForm.TabPrintConvertZip.SelectTab(1)
                                                                                                                                                        oForm.radUseInitialFileLocationConvertion.Checked = True
                                                                                                                                                        oForm.chkSaveToDWG.Checked = False
                                                                                                                                                        oForm.chkSaveToDXF.Checked = False
                                                                                                                                                        oForm.chkSaveToV7.Checked = False
                                                                                                                                                        oForm.chkSaveToV8.Checked = False
                                                                                                                                                    End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please select converted file location.", "Browse For Folder"}, Sub(oForm)
                                                                                                                                        oForm.TabPrintConvertZip.SelectTab(1)
                                                                                                                                        oForm.radUseFolderConvertion.Checked = True
                                                                                                                                        oForm.txtConvertedFileLocation.Text = ""
                                                                                                                                    End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Folder does not exist! Please re-select converted file location.", "Browse For Folder"}, Sub(oForm)
                                                                                                                                                                  oForm.TabPrintConvertZip.SelectTab(1)
                                                                                                                                                                  oForm.radUseFolderConvertion.Checked = True
                                                                                                                                                                  oForm.txtConvertedFileLocation.Text = sMissing
                                                                                                                                                              End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please enter the Zip file name."}, Sub(oForm)
                                                                                                         oForm.TabPrintConvertZip.SelectTab(2)
                                                                                                         oForm.radUseThisName.Checked = True
                                                                                                         oForm.txtZipFileName.Text = ""
                                                                                                     End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please select Zip file location.", "Browse For Folder"}, Sub(oForm)
                                                                                                                                 oForm.TabPrintConvertZip.SelectTab(2)
                                                                                                                                 oForm.radZipFilesIndividually.Checked = True
                                                                                                                                 oForm.txtZipFileLocation.Text = ""
                                                                                                                             End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Folder does not exist! Please re-select Zip file location.", "Browse For Folder"}, Sub(oForm)
                                                                                                                                                           oForm.TabPrintConvertZip.SelectTab(2)
                                                                                                                                                           oForm.radZipFilesIndividually.Checked = True
                                                                                                                                                           oForm.txtZipFileLocation.Text = sMissing
                                                                                                                                                       End Sub),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"The application is in drag and drop mode, but there are no files in the drag and drop file list."}, Sub(oForm) oForm.UserDGV_DragDrop.DataGridView1.Rows.Clear()),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"The application is in Search Folder mode, but there are no files in the list."}, Sub(oForm) oForm.TabFileSelection.SelectTab(2)),
            Tuple.Create(Of String(), Action(Of Batch_DGN.Form1))({"Please start MicroStation then try again!"}, Sub(oForm) StopMicroStation())}
        ' Cases run in list order. The one that stops MicroStation must come last, because SetUp
        ' restarts the process only before each test, not before each case.
        For Each oCase In oCases
            ' A fresh form per case keeps one case's broken setting from affecting the next.
            Dim oForm As Batch_DGN.Form1 = PrintTab(sFiles)
            oCase.Item2.Invoke(oForm)
            Dim sDialogs As List(Of String) = Nothing
            ' No check may send a key-in, and none may write any result rows.
            Assert.That(RunBatch(oForm, sDialogs, oAnswers), [Is].Empty)
            Assert.That(sDialogs, [Is].EqualTo(oCase.Item1))
            Assert.That(oForm.UserDGV_BatchResults.DataGridView1.DataSource, [Is].Null)
        Next
    End Sub

End Class
