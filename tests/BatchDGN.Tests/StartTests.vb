''' <summary>
''' The start of the program, its saved settings and instruction panels, and the licence dialog with
''' the trial it guards.
''' </summary>
<TestFixture>
Public Class StartTests

    ''' <summary>
    ''' The registry section under which the trial keeps its state, as TrialLicense names it.
    ''' </summary>
    Private Shared Function TrialSection() As String
        ' The assembly's name and major version, encrypted with TrialLicense's own key, give the
        ' registry section name.
        Dim oProgram As Reflection.AssemblyName = GetType(Batch_DGN.Form1).Assembly.GetName()
        Return Batch_DGN.TrialLicense.SymmCrypto.Encrypt(oProgram.Name & oProgram.Version.Major.ToString, Batch_DGN.TrialLicense.EncryptionKey)
    End Function

    ''' <summary>
    ''' Closes the program and sets when its trial started; Nothing is a machine it never ran on.
    ''' </summary>
    Private Shared Sub NewStart(Optional ByVal oTrialStarted As Date? = Nothing)
        ' Dropping the default Form1 means the next access to it builds a fresh window.
        Batch_DGN.My.MyProject.Forms.Form1 = Nothing
        Try
            ' DeleteSetting throws ArgumentException when the section does not exist, which is
            ' what a new machine looks like, so that case is ignored.
            DeleteSetting(TrialSection())
        Catch ex As ArgumentException
        End Try
        ' The trial's start goes under key 02 of the section as yyyy-MM-dd.
        If oTrialStarted.HasValue Then SaveSetting(TrialSection(), "position", "02", oTrialStarted.Value.ToString("yyyy-MM-dd"))
    End Sub

    ''' <summary>
    ''' Starts the program; returns the licence dialog's text of days left and user code.
    ''' </summary>
    Private Shared Function Start(ByRef oForm As Batch_DGN.Form1) As String
        Dim sLicence As String = ""
        ' The licence dialog that opens during the start is read, its Label2 and UserCodeBox texts
        ' are joined with a bar, and it is cancelled.
        oForm = MainForm(Sub(oLicence)
                             sLicence = oLicence.Controls.Find("Label2", True)(0).Text & "|" & oLicence.Controls.Find("UserCodeBox", True)(0).Text
                             DialogAnswerer.Click(oLicence, "btnCancel")
                         End Sub)
        Return sLicence
    End Function

    Private Shared Function LogText() As String
        Return File.ReadAllText(Base.clsLogToFile.Get_LogPathAndFileName())
    End Function

    <Test>
    Public Sub Start_OnANewMachine_ShowsTheTrialThenTheReadyMainWindow()
        NewStart()
        Dim oForm As Batch_DGN.Form1 = Nothing
        ' Item 0 is the days-left text and item 1 is the user code.
        Dim sLicence() As String = Start(oForm).Split("|"c)

        ' A machine with no trial record gets the full 30 days.
        Assert.That(sLicence(0), [Is].EqualTo("There are 30 day(s) left in your grace period."))
        Assert.That(sLicence(1), [Is].Not.Empty)
        Assert.That(oForm.Text, [Is].EqualTo("BatchDGN ~ Ver.1.0 ~ BriteVio"))
        Assert.That(oForm.ClientSize.Width, [Is].AtLeast(897))
        Assert.That(oForm.ClientSize.Height, [Is].AtLeast(692))
        ' Each main control must lie wholly inside the client area at the start size.
        For Each oControl As Control In {oForm.btnExit, oForm.btnStartBatch, oForm.StatusStrip1, oForm.tabFilesSelection_BatchResults, oForm.TabPrintConvertZip}
            Assert.That(oForm.ClientRectangle.Contains(oControl.Bounds), [Is].True, oControl.Name)
        Next
        Assert.That(oForm.ToolStripStatusLabel1.Text, [Is].EqualTo("Ready"))
        Assert.That(oForm.ReprocessButton.Visible, [Is].True)
        Assert.That(oForm.lstPlotDevices.Items, Has.Member("Plotter"))
        ' Choosing the plotter fills the media sizes, and A4 must be among them.
        oForm.lstPlotDevices.SelectedItem = "Plotter"
        Assert.That(oForm.lstMediaSizes.Items, Has.Member("A4"))
        Assert.That(LogText(), Does.Contain("Log Type: Start Program"))
    End Sub

    <Test>
    Public Sub ClosingTheWindow_SavesTheSettingsAndLogsTheEnd_AndTheNextStartRestoresThem()
        Dim oForm As Batch_DGN.Form1 = MainForm()
        ' Size, position, Zip tab, name, DXF choice and plot settings are all changed before
        ' closing, so each can be checked after the restart.
        oForm.Size = New Drawing.Size(1100, 820)
        oForm.Location = New Drawing.Point(40, 50)
        oForm.TabPrintConvertZip.SelectTab(2)
        oForm.radUseThisName.Checked = True
        oForm.txtZipFileName.Text = "kept"
        oForm.chkSaveToDXF.Checked = True
        oForm.lstPlotDevices.SelectedItem = "Plotter"
        oForm.lstMediaSizes.SelectedItem = "A4"
        oForm.Close()
        ' The last End entry must come after the last Start entry, which shows that this close
        ' logged it.
        Assert.That(LogText().LastIndexOf("Log Type: End"), [Is].GreaterThan(LogText().LastIndexOf("Log Type: Start Program")))

        ' The restart reads back every value set above.
        Start(oForm)
        Assert.That(oForm.Size, [Is].EqualTo(New Drawing.Size(1100, 820)))
        Assert.That(oForm.Location, [Is].EqualTo(New Drawing.Point(40, 50)))
        Assert.That(oForm.TabPrintConvertZip.SelectedIndex, [Is].EqualTo(2))
        Assert.That(oForm.radUseThisName.Checked AndAlso oForm.chkSaveToDXF.Checked, [Is].True)
        Assert.That(oForm.txtZipFileName.Text, [Is].EqualTo("kept"))
        Assert.That(oForm.lstPlotDevices.Text & " " & oForm.lstMediaSizes.Text, [Is].EqualTo("Plotter A4"))
        ' After the first start the instruction panels start hidden.
        Assert.That(oForm.Controls.Find("TableLayoutPanel1", True)(0).Width, [Is].EqualTo(22))
    End Sub

    <Test>
    Public Sub InstructionPanels_HideOnTheirLabel_AndShowAgainOnAClick()
        Dim oForm As Batch_DGN.Form1 = MainForm()
        ' The three panels are found by number, and each one's label and picture carry the same
        ' number.
        For Each sPanel As String In {"1", "2", "3"}
            Dim oPanel As Control = oForm.Controls.Find("TableLayoutPanel" & sPanel, True)(0)
            ' A click on a panel widens it to 465; its label shrinks it to 22, and its picture
            ' widens it again.
            TestSetup.Raise(oPanel, "OnClick", EventArgs.Empty)
            Assert.That(oPanel.Width, [Is].EqualTo(465))
            TestSetup.Raise(oForm.Controls.Find("lblHide" & sPanel, True)(0), "OnClick", EventArgs.Empty)
            Assert.That(oPanel.Width, [Is].EqualTo(22))
            TestSetup.Raise(oForm.Controls.Find("PictureBox" & sPanel, True)(0), "OnClick", EventArgs.Empty)
            Assert.That(oPanel.Width, [Is].EqualTo(465))
        Next
    End Sub

    <Test>
    Public Sub Licence_RefusesAnEmptyOrWrongKey_AndSavesNothing()
        Dim oForm As Batch_DGN.Form1 = MainForm()
        Dim oWrongKey As Exception = Nothing
        ' ReprocessButton opens the licence dialog, recorded as License, and the Validate clicks
        ' inside it are answered in turn.
        Dim sTexts As List(Of String) = Press(oForm.ReprocessButton,
                                              Sub(oLicence)
                                                  oLicence.Controls.Find("LicenseKeyBox", True)(0).Text = ""
                                                  DialogAnswerer.Click(oLicence, "ValidateButton")
                                                  ' Of the two Validate clicks, the empty key and the
                                                  ' wrong key, one gives the failure message and the
                                                  ' other throws, which is caught so that Cancel still
                                                  ' runs.
                                                  oLicence.Controls.Find("LicenseKeyBox", True)(0).Text = "AAAA-BBBB-CCCC"
                                                  Try
                                                      DialogAnswerer.Click(oLicence, "ValidateButton")
                                                  Catch ex As Exception
                                                      oWrongKey = ex
                                                  End Try
                                                  DialogAnswerer.Click(oLicence, "btnCancel")
                                              End Sub)
        Assert.That(sTexts, [Is].EqualTo({"License", "Validation failed! Please contact sales@vendor.example for help."}))
        Assert.That(oWrongKey, [Is].Not.Null)
        ' Key 01 of the trial section is still empty, so no licence was saved.
        Assert.That(GetSetting(TrialSection(), "position", "01", ""), [Is].Empty)
        Assert.That(oForm.ReprocessButton.Visible, [Is].True)
        Assert.That(Batch_DGN.TrialLicense.IsLicenseValid(), [Is].False)
    End Sub

    <Test>
    Public Sub Licence_ShowsTheTrialDaysLeft_CountingDownFromItsStart()
        ' A start 10 days ago leaves 30 - 10 = 20 days.
        NewStart(Today.AddDays(-10))
        Dim oForm As Batch_DGN.Form1 = Nothing
        Assert.That(Start(oForm), Does.StartWith("There are 20 day(s) left in your grace period.|"))
        Assert.That(Batch_DGN.TrialLicense.lZileramase, [Is].EqualTo(20))
    End Sub

    <Test>
    Public Sub TrialThatIsOver_ShowsTheLicenceAtStartBatch_AndRunsNothing()
        ' A start 40 days ago would leave 30 - 40 = -10 days, which is shown as 0.
        NewStart(Today.AddDays(-40))
        Dim oForm As Batch_DGN.Form1 = Nothing
        Assert.That(Start(oForm), Does.StartWith("There are 0 day(s) left in your grace period.|"))
        DropFiles(FilesTab("Drag and Drop").UserDGV_DragDrop.DataGridView1, TestSetup.MakeFiles("trial", "a.dgn"))
        oForm.TabPrintConvertZip.SelectTab(2)
        oForm.radZipFilesIndividually.Checked = True
        oForm.txtZipFileLocation.Text = TestSetup.Folder
        ' The results source is cleared, so a source still Nothing after Start Batch shows that
        ' the batch did not run.
        oForm.UserDGV_BatchResults.DataGridView1.DataSource = Nothing
        ' Key L of the section is read first, with 0 when it is missing, so that the press can be
        ' shown to add exactly 1.
        Dim sClicks As String = GetSetting(TrialSection(), "position", "L", "0")

        ' With the trial over, Start Batch shows only the licence dialog, which is cancelled.
        Assert.That(Press(oForm.btnStartBatch, Sub(oLicence) DialogAnswerer.Click(oLicence, "btnCancel")), [Is].EqualTo({"License"}))
        Assert.That(oForm.UserDGV_BatchResults.DataGridView1.DataSource, [Is].Null)
        Assert.That(GetSetting(TrialSection(), "position", "L", "0"), [Is].EqualTo((CInt(sClicks) + 1).ToString))
        ' The trial record is removed so later tests start on a new machine.
        NewStart()
    End Sub

    <Test>
    Public Sub TrialState_IsUpdatedOnce_GivingAnOverTrialTenMoreDays()
        NewStart(Today.AddDays(-40))
        ' A trial started 40 days ago gives preatirziu 0 before the update and 10 after it.
        Assert.That(Batch_DGN.TrialLicense.preatirziu(), [Is].EqualTo(0))
        Batch_DGN.TrialLicense.UpdateTrialState()
        Assert.That(Batch_DGN.TrialLicense.preatirziu(), [Is].EqualTo(10))
        ' The old start date is written back and preatirziu is called before a second
        ' UpdateTrialState, which must not give the ten days again.
        SaveSetting(TrialSection(), "position", "02", Today.AddDays(-40).ToString("yyyy-MM-dd"))
        Batch_DGN.TrialLicense.preatirziu()
        Batch_DGN.TrialLicense.UpdateTrialState()
        Assert.That(Batch_DGN.TrialLicense.preatirziu(), [Is].EqualTo(0))
        NewStart()
    End Sub

End Class
