' Sets up the main window of a batch plotting and file-saving tool. The constructor restores saved
' form settings, then either collapses three panels or applies first-run defaults. Load fills the
' caption, tooltips, printer list and the two file-list grids, creates the batch object and checks
' the license. The printer handlers keep the media list in step with the chosen printer through
' one shared PrinterSettings field. The folder picker writes a path that ends in a backslash into
' the output-location box.
Imports Base
Imports System.Drawing.Printing
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private m_cExcel As New clsExcel
    ''' <summary>
    ''' One PrinterSettings instance is reused, so each printer selection rewrites PrinterName and
    ''' PaperSizes then reflects the last printer chosen.
    ''' </summary>
    Private m_oPrinterSettings As New PrinterSettings
    ''' <summary>
    ''' The trailing backslash lets a bare file name be appended directly to this per-user
    ''' application data folder.
    ''' </summary>
    Private m_sSpoolPath As String = Application.UserAppDataPath & "\"
    Private m_sSplicedFilePattern As String = "$__TEMP__oo"
    Private WithEvents m_cDGV_to_XLS As New clsDGV_to_XLS

    Public Sub New()

        InitializeComponent()

        ' Program start is logged before any settings are read.
        clsLogToFile.WriteToErrorLog(clsLogToFile.Title.StartProg, "", "")

        m_cMainFormSettings = New clsMainFormSettings
        ' The form is passed in so saved control states can be applied, which is only possible
        ' after InitializeComponent has created the controls.
        m_cMainFormSettings.LoadFormSettings(Me)

        ' On later runs the three hide handlers are called directly with Nothing for sender and e,
        ' so those handlers must not rely on either argument.
        If Not m_cMainFormSettings.FirstRunOnThisPC Then
            lblHide1_Click(Nothing, Nothing)
            lblHide2_Click(Nothing, Nothing)
            lblHide3_Click(Nothing, Nothing)
        Else
            chkConfirmEachPlot.Checked = False
            chkSaveToDWG.Checked = False
            chkSaveToDXF.Checked = False
            chkSaveToV7.Checked = False
            chkSaveToV8.Checked = False
            ' When this value changes, its CheckedChanged handler below runs and disables the
            ' custom output folder box.
            radUseInitialFileLocationConvertion.Checked = True
        End If

        ' Each panel's Y is kept while X is forced to -2.
        TableLayoutPanel1.Location = New Point(-2, TableLayoutPanel1.Location.Y)
        TableLayoutPanel2.Location = New Point(-2, TableLayoutPanel2.Location.Y)
        TableLayoutPanel3.Location = New Point(-2, TableLayoutPanel3.Location.Y)

        chkUse_Spooler.Visible = False

    End Sub

#Region "Main Tab"

    Private Sub ReprocessButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReprocessButton.Click
        Dim oLicenseForm As New LicenseForm
        oLicenseForm.ShowDialog()
    End Sub

    Private Sub ShowSplash()
        Dim Splash As New frmSplashScreen
        Splash.ShowDialog()
    End Sub

    ''' <summary>
    ''' Load runs after the constructor, so restored settings are already in place when the defaults
    ''' below are applied.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.Text = My.Application.Info.AssemblyName & " ~ Ver." & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & " ~ BriteVio"

            Me.Visible = True
            tabFilesSelection_BatchResults.SelectTab(0)

            'Not used - ment to be used soon
            radAutoSelectOrientation.Visible = False
            txtScale.Visible = False
            chkConfirmEachPlot.Visible = False

            txtNumberCopies.Text = "1"

            ' The splash dialog runs on its own thread, so its modal ShowDialog does not hold up
            ' the rest of Load.
            Dim ShowSplashThread As New Thread(AddressOf ShowSplash)
            ShowSplashThread.Start()

            ToolTip1.SetToolTip(Image1, "Click here to visit our web site and explore more software!")

            ToolTip1.SetToolTip(TabPage1, "Drag and drop files here. Double click to remove one item at a time from the list.")
            ToolTip1.SetToolTip(UserDGV_DragDrop.DataGridView1, "Drag and drop files here. Double click to remove one item at a time from the list.")
            ToolTip1.SetToolTip(btnSelectExcelFile, "Lists all opened Excel files. Select the appropriate Excel file from the list.")

            ToolTip1.SetToolTip(GroupBox11, "Controls whether to print duplicate file names or not")
            ToolTip1.SetToolTip(optDuplicatesYes, "Controls whether to print duplicate file names or not")
            ToolTip1.SetToolTip(optDuplicatesNo, "Controls whether to print duplicate file names or not")
            ToolTip1.SetToolTip(btnSelectFolderListTab, "If the paths of the documents are not included in the list, browse to the folder where documents are located.")
            ToolTip1.SetToolTip(btnExportToExcelDragDrop, "Export list to Excel for future use.")

            ToolTip1.SetToolTip(btnSelectFolder_SearchFoldersTab, "Search for documents in the selected folder(s). You can click Select Folder button again and add other files to the list.")
            ToolTip1.SetToolTip(UserDGV_SearchFolders, "Double click to remove one item at a time from the list.")
            ToolTip1.SetToolTip(btnExportToExcelSearchFolders, "Export list to Excel for future use.")

            ToolTip1.SetToolTip(btnHelp, "Click here to visit our web site for help on this software and to explore more software!")
            ToolTip1.SetToolTip(txtScale, "Print scale factor from 1% to 1000%")
            ToolTip1.SetToolTip(chkUse_Spooler, "Use a spooler to send all plot files grouped together to the plotter.")

            optProcessActiveDoc.Checked = True

            ' Every installed printer name is listed, in the order the system returns them.
            For Each sPrinterName As String In PrinterSettings.InstalledPrinters
                lstPlotDevices.Items.Add(sPrinterName)
            Next
            ' Assigning Text to its own value makes the control look for a matching item, which
            ' can select it and raise SelectedIndexChanged to fill the media list.
            lstPlotDevices.Text = lstPlotDevices.Text
            ToolStripStatusLabel1.ForeColor = Color.White
            ToolStripStatusLabel1.BackColor = Color.Red
            ' The red status and wait cursor stay up during initialization; ResetsInterface is
            ' called at the end of Load.
            Me.Cursor = Cursors.WaitCursor
            ToolStripStatusLabel1.Text = "Please wait. Initializing!"
            Application.DoEvents()

            ' One cell style object is assigned to both grids below.
            Dim oDataGridViewCellStyle As New DataGridViewCellStyle()
            oDataGridViewCellStyle.SelectionBackColor = Color.SkyBlue
            oDataGridViewCellStyle.Font = UserDGV_DragDrop.DataGridView1.Font

            Dim dgvLinkColumn As New DataGridViewLinkColumn
            dgvLinkColumn.DataPropertyName = "Path and File Name"
            dgvLinkColumn.Name = "Path and File Name"
            dgvLinkColumn.HeaderText = "Path and File Name"
            dgvLinkColumn.SortMode = DataGridViewColumnSortMode.Automatic
            dgvLinkColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            UserDGV_DragDrop.DataGridView1.Columns.Add(dgvLinkColumn)
            ' With AutoGenerateColumns off, binding a data source adds no columns beyond this link
            ' column, which binds to the "Path and File Name" property.
            UserDGV_DragDrop.DataGridView1.AutoGenerateColumns = False
            dgvLinkColumn.Width = 780

            UserDGV_DragDrop.DataGridView1.DefaultCellStyle = oDataGridViewCellStyle
            UserDGV_DragDrop.DataGridView1.AllowDrop = True
            UserDGV_DragDrop.DataGridView1.AllowUserToAddRows = False
            UserDGV_DragDrop.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ' The second grid needs its own column instance, because a column can belong to only
            ' one DataGridView; unlike the first grid, drop is not enabled here.
            Dim dgvLinkColumn2 As New DataGridViewLinkColumn
            dgvLinkColumn2.DataPropertyName = "Path and File Name"
            dgvLinkColumn2.Name = "Path and File Name"
            dgvLinkColumn2.HeaderText = "Path and File Name"
            dgvLinkColumn2.SortMode = DataGridViewColumnSortMode.Automatic
            dgvLinkColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            UserDGV_SearchFolders.DataGridView1.Columns.Add(dgvLinkColumn2)
            UserDGV_SearchFolders.DataGridView1.AutoGenerateColumns = False
            dgvLinkColumn2.Width = 780

            UserDGV_SearchFolders.DataGridView1.DefaultCellStyle = oDataGridViewCellStyle
            UserDGV_SearchFolders.DataGridView1.AllowUserToAddRows = False
            UserDGV_SearchFolders.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            UserDGV_SearchFolders.GroupBox1.Text = "Documents found in the specified folder(s):"

            ' The batch object receives the form itself.
            m_cBatch = New clsBatch(Me)

            ResetsInterface()

            ' With a valid license the reprocess button stays hidden; otherwise preatirziu is
            ' called and the license dialog is shown modally before Load finishes.
            If TrialLicense.IsLicenseValid Then
                Me.ReprocessButton.Visible = False
            Else
                ReprocessButton.Visible = True
                TrialLicense.preatirziu()

                Dim oLicenseForm As New LicenseForm
                oLicenseForm.ShowDialog()
            End If

        Catch ex As Exception
            ' Any exception in Load goes to FormatErrorText, and the form still opens with
            ' whatever setup had completed.
            clsError.FormatErrorText(ex, "")
        End Try

    End Sub

#End Region

#Region "Printer Tab"

    ''' <summary>
    ''' Choosing a printer rebuilds the media list; if IsValid is false the list stays empty.
    ''' </summary>
    Private Sub lstPlotDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPlotDevices.SelectedIndexChanged

        ToolStripStatusLabel1.ForeColor = Color.White
        ToolStripStatusLabel1.BackColor = Color.Red
        Me.Cursor = Cursors.WaitCursor
        ToolStripStatusLabel1.Text = "Getting Media Sizes..."
        Application.DoEvents()

        With lstMediaSizes
            ' BeginUpdate and EndUpdate stop the list from repainting on each added paper name.
            .BeginUpdate()
            .Items.Clear()
            m_oPrinterSettings.PrinterName = lstPlotDevices.Text

            If m_oPrinterSettings.IsValid() Then
                For Each m_oPaperSize In m_oPrinterSettings.PaperSizes
                    .Items.Add(m_oPaperSize.PaperName)
                Next
            End If
            .EndUpdate()
        End With
        ' Reassigning the text reselects the same paper name if the new printer offers it; if not,
        ' SelectedIndex is -1 and the text is cleared so no stale media name remains.
        lstMediaSizes.Text = lstMediaSizes.Text
        If lstMediaSizes.SelectedIndex < 0 Then
            lstMediaSizes.Text = ""
        End If
        ResetsInterface()

    End Sub

    Private Sub lstMediaSizes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMediaSizes.SelectedIndexChanged
        If Len(lstMediaSizes.Text) > 0 Then
            For Each m_oPaperSize In m_oPrinterSettings.PaperSizes
                If lstMediaSizes.Text = m_oPaperSize.PaperName Then
                End If
            Next
        End If

    End Sub

#End Region

#Region "Functions"

    Private Sub radUseInitialFileLocationConvertion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radUseInitialFileLocationConvertion.CheckedChanged
        ' The output folder box is editable only when the initial-location option is off.
        If radUseInitialFileLocationConvertion.Checked = True Then
            txtConvertedFileLocation.Enabled = False
        Else
            txtConvertedFileLocation.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The browser starts at the folder already typed, if any, and nothing changes when the dialog
    ''' is cancelled.
    ''' </summary>
    Private Sub btnSelectConvertedFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectConvertedFileLocation.Click

        Dim DialogResult As DialogResult

        Dim FolderPath As String = txtConvertedFileLocation.Text

        FolderBrowserDialog1.ShowNewFolderButton = True

        If Len(FolderPath) <> 0 Then
            FolderBrowserDialog1.SelectedPath = FolderPath
        End If

        FolderBrowserDialog1.Description = "Select a Folder"
        DialogResult = FolderBrowserDialog1.ShowDialog
        If DialogResult = Windows.Forms.DialogResult.OK Then
            FolderPath = FolderBrowserDialog1.SelectedPath
            ' Mid with Len as the start reads the last character, so "C:\Out" becomes "C:\Out\"
            ' while a root such as "C:\" is left as is.
            If Mid(FolderPath, Len(FolderPath), 1) <> "\" Then
                FolderPath = FolderBrowserDialog1.SelectedPath & "\"
            End If
            txtConvertedFileLocation.Text = FolderPath

        End If
    End Sub

#End Region


End Class
