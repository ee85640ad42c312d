Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lstPlotDevices = New System.Windows.Forms.ListBox()
        Me.chkSaveToV8 = New System.Windows.Forms.CheckBox()
        Me.chkSaveToDXF = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lstMediaSizes = New System.Windows.Forms.ListBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rad90Degrees = New System.Windows.Forms.RadioButton()
        Me.radAutoSelectOrientation = New System.Windows.Forms.RadioButton()
        Me.rad0Degrees = New System.Windows.Forms.RadioButton()
        Me.btnStartBatch = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkConfirmEachPlot = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtNumberCopies = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.ReprocessButton = New System.Windows.Forms.Button()
        Me.chkScaleToFit = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtScale = New System.Windows.Forms.TextBox()
        Me.grpPrintModelOptions = New System.Windows.Forms.GroupBox()
        Me.Option25 = New System.Windows.Forms.RadioButton()
        Me.Option24 = New System.Windows.Forms.RadioButton()
        Me.Option23 = New System.Windows.Forms.RadioButton()
        Me.Option22 = New System.Windows.Forms.RadioButton()
        Me.Option21 = New System.Windows.Forms.RadioButton()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.btnSelectConvertedFileLocation = New System.Windows.Forms.Button()
        Me.txtConvertedFileLocation = New System.Windows.Forms.TextBox()
        Me.radUseInitialFileLocationConvertion = New System.Windows.Forms.RadioButton()
        Me.radUseFolderConvertion = New System.Windows.Forms.RadioButton()
        Me.TabPrintConvertZip = New System.Windows.Forms.TabControl()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.chkSaveToV7 = New System.Windows.Forms.CheckBox()
        Me.chkSaveToDWG = New System.Windows.Forms.CheckBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.radZipFilesIndividually = New System.Windows.Forms.RadioButton()
        Me.radUseThisName = New System.Windows.Forms.RadioButton()
        Me.txtZipFileName = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSelectZipFileLocation = New System.Windows.Forms.Button()
        Me.txtZipFileLocation = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblHide1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblHide3 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblHide2 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tabFilesSelection_BatchResults = New System.Windows.Forms.TabControl()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.TabFileSelection = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnExportToExcelDragDrop = New System.Windows.Forms.Button()
        Me.UserDGV_DragDrop = New Base.UserDGV()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.optDuplicatesYes = New System.Windows.Forms.RadioButton()
        Me.optDuplicatesNo = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.btnSelectFolderListTab = New System.Windows.Forms.Button()
        Me.txtUseFolderListTab = New System.Windows.Forms.TextBox()
        Me.optFileLocationInExcelLoadList = New System.Windows.Forms.RadioButton()
        Me.optUseFolderLoadList = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtReadStartAtRow = New System.Windows.Forms.TextBox()
        Me.txtReadLookUpColumn = New System.Windows.Forms.TextBox()
        Me.txtReadSheetNumber = New System.Windows.Forms.TextBox()
        Me.btnSelectExcelFile = New System.Windows.Forms.Button()
        Me.txtReadDataFromFile = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnExportToExcelSearchFolders = New System.Windows.Forms.Button()
        Me.txtSelectFiles_SearchFoldersTab = New System.Windows.Forms.TextBox()
        Me.txtSelectFolder_SearchFoldersTab = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnSelectFiles_SearchFoldersTab = New System.Windows.Forms.Button()
        Me.btnSelectFolder_SearchFoldersTab = New System.Windows.Forms.Button()
        Me.chkUseSubFolders = New System.Windows.Forms.CheckBox()
        Me.UserDGV_SearchFolders = New Base.UserDGV()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.optProcessActiveDoc = New System.Windows.Forms.RadioButton()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.UserDGV_BatchResults = New Base.UserDGV()
        Me.chkUse_Spooler = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.grpPrintModelOptions.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabPrintConvertZip.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.tabFilesSelection_BatchResults.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabFileSelection.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lstPlotDevices)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(415, 185)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Print Devices"
        '
        'lstPlotDevices
        '
        Me.lstPlotDevices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPlotDevices.FormattingEnabled = True
        Me.lstPlotDevices.Location = New System.Drawing.Point(6, 17)
        Me.lstPlotDevices.Name = "lstPlotDevices"
        Me.lstPlotDevices.Size = New System.Drawing.Size(403, 160)
        Me.lstPlotDevices.TabIndex = 0
        '
        'chkSaveToV8
        '
        Me.chkSaveToV8.AutoSize = True
        Me.chkSaveToV8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveToV8.Location = New System.Drawing.Point(742, 17)
        Me.chkSaveToV8.Name = "chkSaveToV8"
        Me.chkSaveToV8.Size = New System.Drawing.Size(91, 17)
        Me.chkSaveToV8.TabIndex = 25
        Me.chkSaveToV8.Text = "Convert to V8"
        Me.chkSaveToV8.UseVisualStyleBackColor = True
        '
        'chkSaveToDXF
        '
        Me.chkSaveToDXF.AutoSize = True
        Me.chkSaveToDXF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveToDXF.Location = New System.Drawing.Point(276, 17)
        Me.chkSaveToDXF.Name = "chkSaveToDXF"
        Me.chkSaveToDXF.Size = New System.Drawing.Size(99, 17)
        Me.chkSaveToDXF.TabIndex = 25
        Me.chkSaveToDXF.Text = "Convert to DXF"
        Me.chkSaveToDXF.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lstMediaSizes)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(437, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(415, 185)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Media Sizes"
        '
        'lstMediaSizes
        '
        Me.lstMediaSizes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMediaSizes.FormattingEnabled = True
        Me.lstMediaSizes.Location = New System.Drawing.Point(6, 17)
        Me.lstMediaSizes.Name = "lstMediaSizes"
        Me.lstMediaSizes.Size = New System.Drawing.Size(403, 160)
        Me.lstMediaSizes.TabIndex = 1
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.rad90Degrees)
        Me.GroupBox6.Controls.Add(Me.radAutoSelectOrientation)
        Me.GroupBox6.Controls.Add(Me.rad0Degrees)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(22, 559)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(145, 102)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Drawing Orientation:"
        '
        'rad90Degrees
        '
        Me.rad90Degrees.AutoSize = True
        Me.rad90Degrees.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rad90Degrees.Location = New System.Drawing.Point(42, 63)
        Me.rad90Degrees.Name = "rad90Degrees"
        Me.rad90Degrees.Size = New System.Drawing.Size(78, 17)
        Me.rad90Degrees.TabIndex = 1
        Me.rad90Degrees.Text = "Landscape"
        Me.rad90Degrees.UseVisualStyleBackColor = True
        '
        'radAutoSelectOrientation
        '
        Me.radAutoSelectOrientation.AutoSize = True
        Me.radAutoSelectOrientation.Checked = True
        Me.radAutoSelectOrientation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAutoSelectOrientation.Location = New System.Drawing.Point(42, 17)
        Me.radAutoSelectOrientation.Name = "radAutoSelectOrientation"
        Me.radAutoSelectOrientation.Size = New System.Drawing.Size(80, 17)
        Me.radAutoSelectOrientation.TabIndex = 0
        Me.radAutoSelectOrientation.TabStop = True
        Me.radAutoSelectOrientation.Text = "Auto Select"
        Me.radAutoSelectOrientation.UseVisualStyleBackColor = True
        '
        'rad0Degrees
        '
        Me.rad0Degrees.AutoSize = True
        Me.rad0Degrees.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rad0Degrees.Location = New System.Drawing.Point(42, 40)
        Me.rad0Degrees.Name = "rad0Degrees"
        Me.rad0Degrees.Size = New System.Drawing.Size(58, 17)
        Me.rad0Degrees.TabIndex = 0
        Me.rad0Degrees.Text = "Portrait"
        Me.rad0Degrees.UseVisualStyleBackColor = True
        '
        'btnStartBatch
        '
        Me.btnStartBatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStartBatch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartBatch.Location = New System.Drawing.Point(754, 569)
        Me.btnStartBatch.Name = "btnStartBatch"
        Me.btnStartBatch.Size = New System.Drawing.Size(108, 23)
        Me.btnStartBatch.TabIndex = 8
        Me.btnStartBatch.Text = "Start Batch"
        Me.btnStartBatch.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(754, 623)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(108, 23)
        Me.btnExit.TabIndex = 9
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'chkConfirmEachPlot
        '
        Me.chkConfirmEachPlot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConfirmEachPlot.AutoSize = True
        Me.chkConfirmEachPlot.Location = New System.Drawing.Point(754, 603)
        Me.chkConfirmEachPlot.Name = "chkConfirmEachPlot"
        Me.chkConfirmEachPlot.Size = New System.Drawing.Size(111, 17)
        Me.chkConfirmEachPlot.TabIndex = 10
        Me.chkConfirmEachPlot.Text = "Confirm each print"
        Me.chkConfirmEachPlot.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.txtNumberCopies)
        Me.GroupBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(173, 559)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(105, 102)
        Me.GroupBox8.TabIndex = 11
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Number of Copies:"
        '
        'txtNumberCopies
        '
        Me.txtNumberCopies.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumberCopies.Location = New System.Drawing.Point(18, 49)
        Me.txtNumberCopies.Name = "txtNumberCopies"
        Me.txtNumberCopies.Size = New System.Drawing.Size(68, 20)
        Me.txtNumberCopies.TabIndex = 0
        Me.txtNumberCopies.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Image1
        '
        Me.Image1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(837, 7)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(56, 33)
        Me.Image1.TabIndex = 14
        Me.Image1.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(614, 623)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(108, 23)
        Me.btnHelp.TabIndex = 15
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ReprocessButton
        '
        Me.ReprocessButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReprocessButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReprocessButton.Location = New System.Drawing.Point(614, 569)
        Me.ReprocessButton.Name = "ReprocessButton"
        Me.ReprocessButton.Size = New System.Drawing.Size(108, 23)
        Me.ReprocessButton.TabIndex = 23
        Me.ReprocessButton.Text = "Register"
        Me.ReprocessButton.UseVisualStyleBackColor = True
        '
        'chkScaleToFit
        '
        Me.chkScaleToFit.AutoSize = True
        Me.chkScaleToFit.Checked = True
        Me.chkScaleToFit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkScaleToFit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkScaleToFit.Location = New System.Drawing.Point(11, 36)
        Me.chkScaleToFit.Name = "chkScaleToFit"
        Me.chkScaleToFit.Size = New System.Drawing.Size(63, 17)
        Me.chkScaleToFit.TabIndex = 23
        Me.chkScaleToFit.Text = "Fit View"
        Me.chkScaleToFit.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.chkScaleToFit)
        Me.GroupBox7.Controls.Add(Me.txtScale)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(453, 559)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(91, 80)
        Me.GroupBox7.TabIndex = 11
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Print Scale:"
        '
        'txtScale
        '
        Me.txtScale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScale.Location = New System.Drawing.Point(11, 49)
        Me.txtScale.Name = "txtScale"
        Me.txtScale.Size = New System.Drawing.Size(68, 20)
        Me.txtScale.TabIndex = 0
        Me.txtScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'grpPrintModelOptions
        '
        Me.grpPrintModelOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPrintModelOptions.Controls.Add(Me.Option25)
        Me.grpPrintModelOptions.Controls.Add(Me.Option24)
        Me.grpPrintModelOptions.Controls.Add(Me.Option23)
        Me.grpPrintModelOptions.Controls.Add(Me.Option22)
        Me.grpPrintModelOptions.Controls.Add(Me.Option21)
        Me.grpPrintModelOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPrintModelOptions.Location = New System.Drawing.Point(284, 559)
        Me.grpPrintModelOptions.Name = "grpPrintModelOptions"
        Me.grpPrintModelOptions.Size = New System.Drawing.Size(163, 102)
        Me.grpPrintModelOptions.TabIndex = 24
        Me.grpPrintModelOptions.TabStop = False
        Me.grpPrintModelOptions.Text = "Print Model Options"
        '
        'Option25
        '
        Me.Option25.AutoSize = True
        Me.Option25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option25.Location = New System.Drawing.Point(17, 82)
        Me.Option25.Name = "Option25"
        Me.Option25.Size = New System.Drawing.Size(73, 17)
        Me.Option25.TabIndex = 3
        Me.Option25.Text = "All Models"
        Me.Option25.UseVisualStyleBackColor = True
        '
        'Option24
        '
        Me.Option24.AutoSize = True
        Me.Option24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option24.Location = New System.Drawing.Point(17, 65)
        Me.Option24.Name = "Option24"
        Me.Option24.Size = New System.Drawing.Size(104, 17)
        Me.Option24.TabIndex = 2
        Me.Option24.Text = "All Sheet Models"
        Me.Option24.UseVisualStyleBackColor = True
        '
        'Option23
        '
        Me.Option23.AutoSize = True
        Me.Option23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option23.Location = New System.Drawing.Point(17, 48)
        Me.Option23.Name = "Option23"
        Me.Option23.Size = New System.Drawing.Size(123, 17)
        Me.Option23.TabIndex = 2
        Me.Option23.Text = "All Extraction Models"
        Me.Option23.UseVisualStyleBackColor = True
        '
        'Option22
        '
        Me.Option22.AutoSize = True
        Me.Option22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option22.Location = New System.Drawing.Point(17, 31)
        Me.Option22.Name = "Option22"
        Me.Option22.Size = New System.Drawing.Size(109, 17)
        Me.Option22.TabIndex = 1
        Me.Option22.Text = "All Design Models"
        Me.Option22.UseVisualStyleBackColor = True
        '
        'Option21
        '
        Me.Option21.AutoSize = True
        Me.Option21.Checked = True
        Me.Option21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option21.Location = New System.Drawing.Point(17, 14)
        Me.Option21.Name = "Option21"
        Me.Option21.Size = New System.Drawing.Size(87, 17)
        Me.Option21.TabIndex = 0
        Me.Option21.TabStop = True
        Me.Option21.Text = "Active Model"
        Me.Option21.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.btnSelectConvertedFileLocation)
        Me.GroupBox12.Controls.Add(Me.txtConvertedFileLocation)
        Me.GroupBox12.Controls.Add(Me.radUseInitialFileLocationConvertion)
        Me.GroupBox12.Controls.Add(Me.radUseFolderConvertion)
        Me.GroupBox12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(16, 74)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(824, 98)
        Me.GroupBox12.TabIndex = 16
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Converted file location:"
        '
        'btnSelectConvertedFileLocation
        '
        Me.btnSelectConvertedFileLocation.Location = New System.Drawing.Point(712, 65)
        Me.btnSelectConvertedFileLocation.Name = "btnSelectConvertedFileLocation"
        Me.btnSelectConvertedFileLocation.Size = New System.Drawing.Size(108, 23)
        Me.btnSelectConvertedFileLocation.TabIndex = 21
        Me.btnSelectConvertedFileLocation.Text = "Select folder"
        Me.btnSelectConvertedFileLocation.UseVisualStyleBackColor = True
        '
        'txtConvertedFileLocation
        '
        Me.txtConvertedFileLocation.Location = New System.Drawing.Point(98, 68)
        Me.txtConvertedFileLocation.Name = "txtConvertedFileLocation"
        Me.txtConvertedFileLocation.Size = New System.Drawing.Size(608, 20)
        Me.txtConvertedFileLocation.TabIndex = 23
        '
        'radUseInitialFileLocationConvertion
        '
        Me.radUseInitialFileLocationConvertion.AutoSize = True
        Me.radUseInitialFileLocationConvertion.Checked = True
        Me.radUseInitialFileLocationConvertion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radUseInitialFileLocationConvertion.Location = New System.Drawing.Point(18, 28)
        Me.radUseInitialFileLocationConvertion.Name = "radUseInitialFileLocationConvertion"
        Me.radUseInitialFileLocationConvertion.Size = New System.Drawing.Size(153, 17)
        Me.radUseInitialFileLocationConvertion.TabIndex = 21
        Me.radUseInitialFileLocationConvertion.TabStop = True
        Me.radUseInitialFileLocationConvertion.Text = "Use initial DGN file location"
        Me.radUseInitialFileLocationConvertion.UseVisualStyleBackColor = True
        '
        'radUseFolderConvertion
        '
        Me.radUseFolderConvertion.AutoSize = True
        Me.radUseFolderConvertion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radUseFolderConvertion.Location = New System.Drawing.Point(18, 70)
        Me.radUseFolderConvertion.Name = "radUseFolderConvertion"
        Me.radUseFolderConvertion.Size = New System.Drawing.Size(76, 17)
        Me.radUseFolderConvertion.TabIndex = 22
        Me.radUseFolderConvertion.Text = "Use folder:"
        Me.radUseFolderConvertion.UseVisualStyleBackColor = True
        '
        'TabPrintConvertZip
        '
        Me.TabPrintConvertZip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabPrintConvertZip.Controls.Add(Me.TabPage6)
        Me.TabPrintConvertZip.Controls.Add(Me.TabPage7)
        Me.TabPrintConvertZip.Controls.Add(Me.TabPage8)
        Me.TabPrintConvertZip.Location = New System.Drawing.Point(22, 320)
        Me.TabPrintConvertZip.Name = "TabPrintConvertZip"
        Me.TabPrintConvertZip.SelectedIndex = 0
        Me.TabPrintConvertZip.Size = New System.Drawing.Size(866, 226)
        Me.TabPrintConvertZip.TabIndex = 25
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox2)
        Me.TabPage6.Controls.Add(Me.GroupBox3)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(858, 200)
        Me.TabPage6.TabIndex = 0
        Me.TabPage6.Text = "Print"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.chkSaveToV7)
        Me.TabPage7.Controls.Add(Me.GroupBox12)
        Me.TabPage7.Controls.Add(Me.chkSaveToV8)
        Me.TabPage7.Controls.Add(Me.chkSaveToDWG)
        Me.TabPage7.Controls.Add(Me.chkSaveToDXF)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(858, 200)
        Me.TabPage7.TabIndex = 1
        Me.TabPage7.Text = "Convert"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'chkSaveToV7
        '
        Me.chkSaveToV7.AutoSize = True
        Me.chkSaveToV7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveToV7.Location = New System.Drawing.Point(518, 17)
        Me.chkSaveToV7.Name = "chkSaveToV7"
        Me.chkSaveToV7.Size = New System.Drawing.Size(91, 17)
        Me.chkSaveToV7.TabIndex = 25
        Me.chkSaveToV7.Text = "Convert to V7"
        Me.chkSaveToV7.UseVisualStyleBackColor = True
        '
        'chkSaveToDWG
        '
        Me.chkSaveToDWG.AutoSize = True
        Me.chkSaveToDWG.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveToDWG.Location = New System.Drawing.Point(33, 17)
        Me.chkSaveToDWG.Name = "chkSaveToDWG"
        Me.chkSaveToDWG.Size = New System.Drawing.Size(105, 17)
        Me.chkSaveToDWG.TabIndex = 25
        Me.chkSaveToDWG.Text = "Convert to DWG"
        Me.chkSaveToDWG.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox4)
        Me.TabPage8.Controls.Add(Me.GroupBox1)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(858, 200)
        Me.TabPage8.TabIndex = 2
        Me.TabPage8.Text = "Zip"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.radZipFilesIndividually)
        Me.GroupBox4.Controls.Add(Me.radUseThisName)
        Me.GroupBox4.Controls.Add(Me.txtZipFileName)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(6, 108)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(846, 96)
        Me.GroupBox4.TabIndex = 17
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Zip File Name:"
        '
        'radZipFilesIndividually
        '
        Me.radZipFilesIndividually.AutoSize = True
        Me.radZipFilesIndividually.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radZipFilesIndividually.Location = New System.Drawing.Point(11, 53)
        Me.radZipFilesIndividually.Name = "radZipFilesIndividually"
        Me.radZipFilesIndividually.Size = New System.Drawing.Size(254, 17)
        Me.radZipFilesIndividually.TabIndex = 38
        Me.radZipFilesIndividually.TabStop = True
        Me.radZipFilesIndividually.Text = "Zip files individually using the original files' names"
        Me.radZipFilesIndividually.UseVisualStyleBackColor = True
        '
        'radUseThisName
        '
        Me.radUseThisName.AutoSize = True
        Me.radUseThisName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radUseThisName.Location = New System.Drawing.Point(11, 22)
        Me.radUseThisName.Name = "radUseThisName"
        Me.radUseThisName.Size = New System.Drawing.Size(101, 17)
        Me.radUseThisName.TabIndex = 37
        Me.radUseThisName.TabStop = True
        Me.radUseThisName.Text = "Use This Name:"
        Me.radUseThisName.UseVisualStyleBackColor = True
        '
        'txtZipFileName
        '
        Me.txtZipFileName.Location = New System.Drawing.Point(113, 19)
        Me.txtZipFileName.Name = "txtZipFileName"
        Me.txtZipFileName.Size = New System.Drawing.Size(603, 20)
        Me.txtZipFileName.TabIndex = 26
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(717, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(23, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = ".zip"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSelectZipFileLocation)
        Me.GroupBox1.Controls.Add(Me.txtZipFileLocation)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(846, 96)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Zip file location:"
        '
        'btnSelectZipFileLocation
        '
        Me.btnSelectZipFileLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectZipFileLocation.Location = New System.Drawing.Point(722, 40)
        Me.btnSelectZipFileLocation.Name = "btnSelectZipFileLocation"
        Me.btnSelectZipFileLocation.Size = New System.Drawing.Size(108, 23)
        Me.btnSelectZipFileLocation.TabIndex = 21
        Me.btnSelectZipFileLocation.Text = "Select folder"
        Me.btnSelectZipFileLocation.UseVisualStyleBackColor = True
        '
        'txtZipFileLocation
        '
        Me.txtZipFileLocation.Location = New System.Drawing.Point(20, 42)
        Me.txtZipFileLocation.Name = "txtZipFileLocation"
        Me.txtZipFileLocation.Size = New System.Drawing.Size(696, 20)
        Me.txtZipFileLocation.TabIndex = 23
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(333, 65)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(29, 24)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(425, 91)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = resources.GetString("Label18.Text")
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(29, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(17, 18)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "1"
        '
        'lblHide1
        '
        Me.lblHide1.AutoSize = True
        Me.lblHide1.BackColor = System.Drawing.Color.DarkOrange
        Me.lblHide1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHide1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHide1.Location = New System.Drawing.Point(29, 118)
        Me.lblHide1.Name = "lblHide1"
        Me.lblHide1.Size = New System.Drawing.Size(430, 41)
        Me.lblHide1.TabIndex = 1
        Me.lblHide1.Text = "Click here to hide these instructions; click again to re-display."
        Me.lblHide1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.MintCream
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblHide1, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label16, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label18, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(-452, 91)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(465, 162)
        Me.TableLayoutPanel1.TabIndex = 28
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(6, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(14, 85)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 34
        Me.PictureBox1.TabStop = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(29, 24)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(398, 26)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Select Drawing Orientation, Number of Copies and Print Model Options if necessary" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Finally, click the Start Batch" & _
            " button to start the batch."
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Red
        Me.Label17.Location = New System.Drawing.Point(29, 3)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(17, 18)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "3"
        '
        'lblHide3
        '
        Me.lblHide3.AutoSize = True
        Me.lblHide3.BackColor = System.Drawing.Color.DarkOrange
        Me.lblHide3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHide3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHide3.Location = New System.Drawing.Point(29, 66)
        Me.lblHide3.Name = "lblHide3"
        Me.lblHide3.Size = New System.Drawing.Size(430, 27)
        Me.lblHide3.TabIndex = 1
        Me.lblHide3.Text = "Click here to hide these instructions; click again to re-display."
        Me.lblHide3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.BackColor = System.Drawing.Color.MintCream
        Me.TableLayoutPanel3.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblHide3, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label17, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label22, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.PictureBox3, 0, 1)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(-452, 574)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(465, 96)
        Me.TableLayoutPanel3.TabIndex = 30
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(6, 27)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(14, 33)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox3.TabIndex = 34
        Me.PictureBox3.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.MintCream
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblHide2, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label7, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox2, 0, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(-452, 358)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(465, 122)
        Me.TableLayoutPanel2.TabIndex = 29
        '
        'lblHide2
        '
        Me.lblHide2.AutoSize = True
        Me.lblHide2.BackColor = System.Drawing.Color.DarkOrange
        Me.lblHide2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHide2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHide2.Location = New System.Drawing.Point(29, 79)
        Me.lblHide2.Name = "lblHide2"
        Me.lblHide2.Size = New System.Drawing.Size(430, 40)
        Me.lblHide2.TabIndex = 1
        Me.lblHide2.Text = "Click here to hide these instructions; click again to re-display."
        Me.lblHide2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(29, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "2"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(29, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(422, 52)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(6, 33)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(14, 33)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 34
        Me.PictureBox2.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 670)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(897, 22)
        Me.StatusStrip1.TabIndex = 33
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(12, 17)
        Me.ToolStripStatusLabel1.Text = "-"
        '
        'tabFilesSelection_BatchResults
        '
        Me.tabFilesSelection_BatchResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFilesSelection_BatchResults.Controls.Add(Me.TabPage9)
        Me.tabFilesSelection_BatchResults.Controls.Add(Me.TabPage10)
        Me.tabFilesSelection_BatchResults.Location = New System.Drawing.Point(22, 19)
        Me.tabFilesSelection_BatchResults.Name = "tabFilesSelection_BatchResults"
        Me.tabFilesSelection_BatchResults.SelectedIndex = 0
        Me.tabFilesSelection_BatchResults.Size = New System.Drawing.Size(866, 295)
        Me.tabFilesSelection_BatchResults.TabIndex = 35
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.TabFileSelection)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(858, 269)
        Me.TabPage9.TabIndex = 0
        Me.TabPage9.Text = "Files Selection"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'TabFileSelection
        '
        Me.TabFileSelection.Controls.Add(Me.TabPage1)
        Me.TabFileSelection.Controls.Add(Me.TabPage2)
        Me.TabFileSelection.Controls.Add(Me.TabPage3)
        Me.TabFileSelection.Controls.Add(Me.TabPage4)
        Me.TabFileSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabFileSelection.Location = New System.Drawing.Point(6, 6)
        Me.TabFileSelection.Name = "TabFileSelection"
        Me.TabFileSelection.SelectedIndex = 0
        Me.TabFileSelection.Size = New System.Drawing.Size(846, 255)
        Me.TabFileSelection.TabIndex = 0
        Me.TabFileSelection.Tag = ""
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnExportToExcelDragDrop)
        Me.TabPage1.Controls.Add(Me.UserDGV_DragDrop)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(838, 229)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Drag and Drop"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnExportToExcelDragDrop
        '
        Me.btnExportToExcelDragDrop.Font = New System.Drawing.Font("Arial Rounded MT Bold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportToExcelDragDrop.Location = New System.Drawing.Point(581, 202)
        Me.btnExportToExcelDragDrop.Name = "btnExportToExcelDragDrop"
        Me.btnExportToExcelDragDrop.Size = New System.Drawing.Size(108, 19)
        Me.btnExportToExcelDragDrop.TabIndex = 44
        Me.btnExportToExcelDragDrop.Text = "Export to Excel"
        Me.btnExportToExcelDragDrop.UseVisualStyleBackColor = True
        '
        'UserDGV_DragDrop
        '
        Me.UserDGV_DragDrop.Location = New System.Drawing.Point(6, 6)
        Me.UserDGV_DragDrop.Name = "UserDGV_DragDrop"
        Me.UserDGV_DragDrop.Size = New System.Drawing.Size(826, 217)
        Me.UserDGV_DragDrop.TabIndex = 27
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox9)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(838, 229)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Load File List"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.GroupBox11)
        Me.GroupBox9.Controls.Add(Me.GroupBox10)
        Me.GroupBox9.Controls.Add(Me.Label5)
        Me.GroupBox9.Controls.Add(Me.Label4)
        Me.GroupBox9.Controls.Add(Me.Label3)
        Me.GroupBox9.Controls.Add(Me.txtReadStartAtRow)
        Me.GroupBox9.Controls.Add(Me.txtReadLookUpColumn)
        Me.GroupBox9.Controls.Add(Me.txtReadSheetNumber)
        Me.GroupBox9.Controls.Add(Me.btnSelectExcelFile)
        Me.GroupBox9.Controls.Add(Me.txtReadDataFromFile)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(826, 215)
        Me.GroupBox9.TabIndex = 19
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Load List from Excel File:"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.optDuplicatesYes)
        Me.GroupBox11.Controls.Add(Me.optDuplicatesNo)
        Me.GroupBox11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox11.Location = New System.Drawing.Point(445, 71)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(103, 39)
        Me.GroupBox11.TabIndex = 21
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Print Duplicates:"
        '
        'optDuplicatesYes
        '
        Me.optDuplicatesYes.AutoSize = True
        Me.optDuplicatesYes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDuplicatesYes.Location = New System.Drawing.Point(13, 17)
        Me.optDuplicatesYes.Name = "optDuplicatesYes"
        Me.optDuplicatesYes.Size = New System.Drawing.Size(43, 17)
        Me.optDuplicatesYes.TabIndex = 21
        Me.optDuplicatesYes.Text = "Yes"
        Me.optDuplicatesYes.UseVisualStyleBackColor = True
        '
        'optDuplicatesNo
        '
        Me.optDuplicatesNo.AutoSize = True
        Me.optDuplicatesNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDuplicatesNo.Location = New System.Drawing.Point(62, 17)
        Me.optDuplicatesNo.Name = "optDuplicatesNo"
        Me.optDuplicatesNo.Size = New System.Drawing.Size(39, 17)
        Me.optDuplicatesNo.TabIndex = 22
        Me.optDuplicatesNo.Text = "No"
        Me.optDuplicatesNo.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btnSelectFolderListTab)
        Me.GroupBox10.Controls.Add(Me.txtUseFolderListTab)
        Me.GroupBox10.Controls.Add(Me.optFileLocationInExcelLoadList)
        Me.GroupBox10.Controls.Add(Me.optUseFolderLoadList)
        Me.GroupBox10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(6, 126)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(814, 87)
        Me.GroupBox10.TabIndex = 16
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Document location"
        '
        'btnSelectFolderListTab
        '
        Me.btnSelectFolderListTab.Location = New System.Drawing.Point(700, 56)
        Me.btnSelectFolderListTab.Name = "btnSelectFolderListTab"
        Me.btnSelectFolderListTab.Size = New System.Drawing.Size(108, 23)
        Me.btnSelectFolderListTab.TabIndex = 21
        Me.btnSelectFolderListTab.Text = "Select folder"
        Me.btnSelectFolderListTab.UseVisualStyleBackColor = True
        '
        'txtUseFolderListTab
        '
        Me.txtUseFolderListTab.Enabled = False
        Me.txtUseFolderListTab.Location = New System.Drawing.Point(93, 58)
        Me.txtUseFolderListTab.Name = "txtUseFolderListTab"
        Me.txtUseFolderListTab.Size = New System.Drawing.Size(601, 20)
        Me.txtUseFolderListTab.TabIndex = 23
        '
        'optFileLocationInExcelLoadList
        '
        Me.optFileLocationInExcelLoadList.AutoSize = True
        Me.optFileLocationInExcelLoadList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optFileLocationInExcelLoadList.Location = New System.Drawing.Point(11, 26)
        Me.optFileLocationInExcelLoadList.Name = "optFileLocationInExcelLoadList"
        Me.optFileLocationInExcelLoadList.Size = New System.Drawing.Size(302, 17)
        Me.optFileLocationInExcelLoadList.TabIndex = 21
        Me.optFileLocationInExcelLoadList.Text = "Document locations are specified in the selected Excel file."
        Me.optFileLocationInExcelLoadList.UseVisualStyleBackColor = True
        '
        'optUseFolderLoadList
        '
        Me.optUseFolderLoadList.AutoSize = True
        Me.optUseFolderLoadList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseFolderLoadList.Location = New System.Drawing.Point(11, 61)
        Me.optUseFolderLoadList.Name = "optUseFolderLoadList"
        Me.optUseFolderLoadList.Size = New System.Drawing.Size(76, 17)
        Me.optUseFolderLoadList.TabIndex = 22
        Me.optUseFolderLoadList.Text = "Use folder:"
        Me.optUseFolderLoadList.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(227, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Start at Row:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(117, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "From Column:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Sheet Number:"
        '
        'txtReadStartAtRow
        '
        Me.txtReadStartAtRow.Location = New System.Drawing.Point(248, 68)
        Me.txtReadStartAtRow.Name = "txtReadStartAtRow"
        Me.txtReadStartAtRow.Size = New System.Drawing.Size(27, 20)
        Me.txtReadStartAtRow.TabIndex = 19
        Me.txtReadStartAtRow.Text = "1"
        '
        'txtReadLookUpColumn
        '
        Me.txtReadLookUpColumn.Location = New System.Drawing.Point(140, 68)
        Me.txtReadLookUpColumn.Name = "txtReadLookUpColumn"
        Me.txtReadLookUpColumn.Size = New System.Drawing.Size(27, 20)
        Me.txtReadLookUpColumn.TabIndex = 19
        '
        'txtReadSheetNumber
        '
        Me.txtReadSheetNumber.Location = New System.Drawing.Point(34, 68)
        Me.txtReadSheetNumber.Name = "txtReadSheetNumber"
        Me.txtReadSheetNumber.Size = New System.Drawing.Size(27, 20)
        Me.txtReadSheetNumber.TabIndex = 19
        Me.txtReadSheetNumber.Text = "1"
        '
        'btnSelectExcelFile
        '
        Me.btnSelectExcelFile.Location = New System.Drawing.Point(706, 25)
        Me.btnSelectExcelFile.Name = "btnSelectExcelFile"
        Me.btnSelectExcelFile.Size = New System.Drawing.Size(108, 23)
        Me.btnSelectExcelFile.TabIndex = 18
        Me.btnSelectExcelFile.Text = "Select Excel File"
        Me.btnSelectExcelFile.UseVisualStyleBackColor = True
        '
        'txtReadDataFromFile
        '
        Me.txtReadDataFromFile.Location = New System.Drawing.Point(10, 27)
        Me.txtReadDataFromFile.Name = "txtReadDataFromFile"
        Me.txtReadDataFromFile.Size = New System.Drawing.Size(690, 20)
        Me.txtReadDataFromFile.TabIndex = 17
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnExportToExcelSearchFolders)
        Me.TabPage3.Controls.Add(Me.txtSelectFiles_SearchFoldersTab)
        Me.TabPage3.Controls.Add(Me.txtSelectFolder_SearchFoldersTab)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.btnSelectFiles_SearchFoldersTab)
        Me.TabPage3.Controls.Add(Me.btnSelectFolder_SearchFoldersTab)
        Me.TabPage3.Controls.Add(Me.chkUseSubFolders)
        Me.TabPage3.Controls.Add(Me.UserDGV_SearchFolders)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(838, 229)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Search Folder"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnExportToExcelSearchFolders
        '
        Me.btnExportToExcelSearchFolders.Font = New System.Drawing.Font("Arial Rounded MT Bold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportToExcelSearchFolders.Location = New System.Drawing.Point(586, 202)
        Me.btnExportToExcelSearchFolders.Name = "btnExportToExcelSearchFolders"
        Me.btnExportToExcelSearchFolders.Size = New System.Drawing.Size(108, 19)
        Me.btnExportToExcelSearchFolders.TabIndex = 44
        Me.btnExportToExcelSearchFolders.Text = "Export to Excel"
        Me.btnExportToExcelSearchFolders.UseVisualStyleBackColor = True
        '
        'txtSelectFiles_SearchFoldersTab
        '
        Me.txtSelectFiles_SearchFoldersTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelectFiles_SearchFoldersTab.Location = New System.Drawing.Point(73, 8)
        Me.txtSelectFiles_SearchFoldersTab.Name = "txtSelectFiles_SearchFoldersTab"
        Me.txtSelectFiles_SearchFoldersTab.Size = New System.Drawing.Size(25, 20)
        Me.txtSelectFiles_SearchFoldersTab.TabIndex = 31
        Me.txtSelectFiles_SearchFoldersTab.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtSelectFiles_SearchFoldersTab.Visible = False
        '
        'txtSelectFolder_SearchFoldersTab
        '
        Me.txtSelectFolder_SearchFoldersTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelectFolder_SearchFoldersTab.Location = New System.Drawing.Point(198, 6)
        Me.txtSelectFolder_SearchFoldersTab.Name = "txtSelectFolder_SearchFoldersTab"
        Me.txtSelectFolder_SearchFoldersTab.Size = New System.Drawing.Size(25, 20)
        Me.txtSelectFolder_SearchFoldersTab.TabIndex = 31
        Me.txtSelectFolder_SearchFoldersTab.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtSelectFolder_SearchFoldersTab.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(111, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 13)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "or"
        '
        'btnSelectFiles_SearchFoldersTab
        '
        Me.btnSelectFiles_SearchFoldersTab.Location = New System.Drawing.Point(6, 6)
        Me.btnSelectFiles_SearchFoldersTab.Name = "btnSelectFiles_SearchFoldersTab"
        Me.btnSelectFiles_SearchFoldersTab.Size = New System.Drawing.Size(92, 23)
        Me.btnSelectFiles_SearchFoldersTab.TabIndex = 36
        Me.btnSelectFiles_SearchFoldersTab.Text = "Select files"
        Me.btnSelectFiles_SearchFoldersTab.UseVisualStyleBackColor = True
        '
        'btnSelectFolder_SearchFoldersTab
        '
        Me.btnSelectFolder_SearchFoldersTab.Location = New System.Drawing.Point(138, 6)
        Me.btnSelectFolder_SearchFoldersTab.Name = "btnSelectFolder_SearchFoldersTab"
        Me.btnSelectFolder_SearchFoldersTab.Size = New System.Drawing.Size(92, 23)
        Me.btnSelectFolder_SearchFoldersTab.TabIndex = 17
        Me.btnSelectFolder_SearchFoldersTab.Text = "Select Folder"
        Me.btnSelectFolder_SearchFoldersTab.UseVisualStyleBackColor = True
        '
        'chkUseSubFolders
        '
        Me.chkUseSubFolders.AutoSize = True
        Me.chkUseSubFolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseSubFolders.Location = New System.Drawing.Point(239, 10)
        Me.chkUseSubFolders.Name = "chkUseSubFolders"
        Me.chkUseSubFolders.Size = New System.Drawing.Size(114, 17)
        Me.chkUseSubFolders.TabIndex = 6
        Me.chkUseSubFolders.Text = "Include Subfolders"
        Me.chkUseSubFolders.UseVisualStyleBackColor = True
        '
        'UserDGV_SearchFolders
        '
        Me.UserDGV_SearchFolders.Location = New System.Drawing.Point(3, 35)
        Me.UserDGV_SearchFolders.Name = "UserDGV_SearchFolders"
        Me.UserDGV_SearchFolders.Size = New System.Drawing.Size(829, 188)
        Me.UserDGV_SearchFolders.TabIndex = 38
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.optProcessActiveDoc)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(838, 229)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Active Document"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'optProcessActiveDoc
        '
        Me.optProcessActiveDoc.AutoSize = True
        Me.optProcessActiveDoc.Checked = True
        Me.optProcessActiveDoc.Location = New System.Drawing.Point(24, 22)
        Me.optProcessActiveDoc.Name = "optProcessActiveDoc"
        Me.optProcessActiveDoc.Size = New System.Drawing.Size(167, 17)
        Me.optProcessActiveDoc.TabIndex = 21
        Me.optProcessActiveDoc.TabStop = True
        Me.optProcessActiveDoc.Text = "Process active document only"
        Me.optProcessActiveDoc.UseVisualStyleBackColor = True
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.Button1)
        Me.TabPage10.Controls.Add(Me.UserDGV_BatchResults)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(858, 269)
        Me.TabPage10.TabIndex = 1
        Me.TabPage10.Text = "Batch Results"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Arial Rounded MT Bold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(588, 242)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(108, 19)
        Me.Button1.TabIndex = 45
        Me.Button1.Text = "Export to Excel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'UserDGV_BatchResults
        '
        Me.UserDGV_BatchResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserDGV_BatchResults.Location = New System.Drawing.Point(6, 6)
        Me.UserDGV_BatchResults.Name = "UserDGV_BatchResults"
        Me.UserDGV_BatchResults.Size = New System.Drawing.Size(846, 257)
        Me.UserDGV_BatchResults.TabIndex = 34
        '
        'chkUse_Spooler
        '
        Me.chkUse_Spooler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUse_Spooler.AutoSize = True
        Me.chkUse_Spooler.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUse_Spooler.Location = New System.Drawing.Point(464, 645)
        Me.chkUse_Spooler.Name = "chkUse_Spooler"
        Me.chkUse_Spooler.Size = New System.Drawing.Size(134, 17)
        Me.chkUse_Spooler.TabIndex = 38
        Me.chkUse_Spooler.Text = "Send plot files together"
        Me.chkUse_Spooler.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(897, 692)
        Me.Controls.Add(Me.chkUse_Spooler)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.tabFilesSelection_BatchResults)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Controls.Add(Me.TabPrintConvertZip)
        Me.Controls.Add(Me.grpPrintModelOptions)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.ReprocessButton)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.chkConfirmEachPlot)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnStartBatch)
        Me.Controls.Add(Me.GroupBox6)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(913, 730)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.grpPrintModelOptions.ResumeLayout(False)
        Me.grpPrintModelOptions.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabPrintConvertZip.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.tabFilesSelection_BatchResults.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabFileSelection.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
