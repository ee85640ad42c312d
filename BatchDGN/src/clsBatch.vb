' Runs batch print, convert and zip jobs over a DataTable of design files, driving MicroStation
' through the inherited connection, open and key-in helpers. Callers set dtFiles, which must hold
' a "Path and File Name" column, and the job properties before calling a Start method. Each Start
' method adds Status and Date columns if they are missing, marks every row Pending, and binds the
' table to the given grid. It then rewrites each row's Status as it works, calling
' Application.DoEvents so the grid repaints. The loops stop early once the form's exit button
' caption reads "Exit".
Imports System.Management
Imports Ionic.Zip
Imports System.Data.Common
Imports Microsoft.VisualBasic.Logging
Imports System.Data
Imports System.IO


Public Class clsBatch
    Inherits clsMicroStation

    ''' <summary>
    ''' The form whose exit button caption and check boxes (scale to fit, use spooler) steer the
    ''' batch loops.
    ''' </summary>
    Private m_oForm1 As Form1

    Public Sub New(ByVal oForm1 As Form1)
        m_oForm1 = oForm1
    End Sub

    ''' <summary>
    ''' Replaced by a new instance at the start of every StartBatchZip call.
    ''' </summary>
    Private WithEvents m_cIonicZip As clsIonicZip

    'objects needed
    Private m_dtFiles As DataTable

    'Print
    Private m_sPrinterName As String
    Private m_sPaperName As String
    ''' <summary>
    ''' Scanned for the checked radio button named Option21 to Option25, which decides which models
    ''' StartBatchPrint prints, so it must be assigned first.
    ''' </summary>
    Public m_cntrPrintModelOptions As System.Windows.Forms.Control.ControlCollection

    'Convert
    Private m_bSaveToDWG As Boolean
    Private m_bSaveToDXF As Boolean
    Private m_bSaveToV7 As Boolean
    Private m_bSaveToV8 As Boolean
    ''' <summary>
    ''' When True, exports are written beside each source file; otherwise they go under
    ''' m_sConvertedFileLocation.
    ''' </summary>
    Private m_bUseInitialFileLocationConvertion As Boolean
    ''' <summary>
    ''' Joined directly to the file name, so it needs a trailing path separator.
    ''' </summary>
    Private m_sConvertedFileLocation As String

    'Zip
    Private m_sZipFileName As String
    ''' <summary>
    ''' True gives one archive per row, named after the file; False gives a single archive named
    ''' sZipFileName plus ".zip".
    ''' </summary>
    Private m_bZipFilesIndividually As Boolean
    Private m_bUseInitialFileLocationZip As Boolean
    ''' <summary>
    ''' Joined directly to the archive name, so it needs a trailing path separator.
    ''' </summary>
    Private m_sZipFileLocation As String

    ''' <summary>
    ''' The Start methods add Status and Date columns to this table, and the grid shows it through
    ''' data binding.
    ''' </summary>
    Public Property dtFiles() As DataTable
        Get
            Return m_dtFiles
        End Get
        Set(ByVal value As DataTable)
            m_dtFiles = value
        End Set
    End Property

#Region "Print"


    Public Property sPrinterName() As String
        Get
            Return m_sPrinterName
        End Get
        Set(ByVal value As String)
            m_sPrinterName = value
        End Set
    End Property
    Public Property sPaperName() As String
        Get
            Return m_sPaperName
        End Get
        Set(ByVal value As String)
            m_sPaperName = value
        End Set
    End Property
    'status "", error and actions (open, change printer, paper...)
    Public Function StartBatchPrint(ByRef dgv As DataGridView, ByRef TabFileSelection As TabControl) As Boolean
        ' A False result means only that MicroStation could not be reached; each file's outcome is
        ' reported through its row's Status.
        Dim dr As DataRow
        Dim control As System.Windows.Forms.Control
        Dim dtbModelList As DataTable
        Dim dtrModel As DataRow
        Dim iActivView As Integer

        'delete spliced files
        clsPrint.DeleteSplicedFiles()
        'create columns
        If (dtFiles.Columns.Contains("Status") = False) Then dtFiles.Columns.Add("Status", GetType(String))
        'set status as pending for every file
        For Each drLooper As DataRow In dtFiles.Rows
            drLooper("Status") = "Pending."
        Next
        If (dtFiles.Columns.Contains("Date") = False) Then dtFiles.Columns.Add("Date", GetType(DateTime))

        Application.DoEvents()
        ' First tries to start or attach by opening empty.dgn from the application folder, then
        ' falls back to an empty path; the batch aborts only if both attempts fail.
        If (StartOrAttach(Base.clsUtil.Path_FixTrailingSeparator(Base.clsUtil.GetApplicationDirectoryPath(), "") & "empty.dgn") = False) Then
            If (StartOrAttach("") = False) Then
                MsgBox("Cannot connect to MicroStation!") : Return False
            End If
        End If

        'start the batch
        SetUserDGV1_BatchResults(dgv)
        For Each dr In dtFiles.Rows

            ' The exit button caption works as a cancel flag; rows after the break keep their
            ' "Pending." status.
            If (m_oForm1.btnExit.Text = "Exit") Then
                Exit For
            End If
            'open the file
            If (TabFileSelection.SelectedTab.Text <> "Active Document") Then 'when convering the file is already open
                ' On the Active Document tab nothing is opened, so the batch works on whatever
                ' design is already active.
                If (System.IO.File.Exists(dr("Path and File Name").ToString()) = True) Then
                    dr("Status") = "Opening."

                    Application.DoEvents()

                    m_oMicroStation.Visible = False
                    m_oMicroStation.Visible = True
                    OpenDesignFile(dr("Path and File Name").ToString(), True)
                Else
                    dr("Status") = "File not found."
                End If
            End If




            'set the settings
            If (CStr(dr("Status")) <> "File not found.") Then
                dr("Status") = "Settings."
                Application.DoEvents()
                ' Printer and paper are re-sent as key-ins for every file before any model prints.
                SendCommand("print printername " & sPrinterName)
                SendCommand("print papername " & sPaperName)

                dtbModelList = Nothing
                ' Option21 selects the active model only; Option22, 23 and 24 select normal,
                ' drawing and sheet models; Option25 uses the normal enumeration with its second
                ' argument True. If several were checked, the last one in collection order would
                ' win.
                For Each control In m_cntrPrintModelOptions
                    If (control.GetType() Is GetType(System.Windows.Forms.RadioButton)) Then
                        If DirectCast(control, Windows.Forms.RadioButton).Checked Then
                            Select Case control.Name
                                Case "Option21"
                                    dtbModelList = GetActiveModel()
                                Case "Option22"
                                    dtbModelList = EnumerateModels(MicroStationDGN.MsdModelType.msdModelTypeNormal, False)
                                Case "Option23"
                                    dtbModelList = EnumerateModels(MicroStationDGN.MsdModelType.msdModelTypeDrawing, False)
                                Case "Option24"
                                    dtbModelList = EnumerateModels(MicroStationDGN.MsdModelType.msdModelTypeSheet, False)
                                Case "Option25"
                                    dtbModelList = EnumerateModels(MicroStationDGN.MsdModelType.msdModelTypeNormal, True)
                            End Select
                        End If
                    End If
                Next
                ' The first column of each model row holds a ModelReference; every model is
                ' activated and printed in turn, so one file can produce several prints.
                For Each dtrModel In dtbModelList.Rows
                    ActivateModel(CType(dtrModel.Item(0), MicroStationDGN.ModelReference))
                    dr("Status") = "Printing."
                    Application.DoEvents()

                    ' Scale to fit fits the active view, then sets the print boundary to fit all
                    ' and maximizes it before executing.
                    If (m_oForm1.chkScaleToFit.Checked = True) Then
                        iActivView = Get_ActiveView_Index()
                        SendCommand("FIT VIEW EXTENDED " & iActivView.ToString())
                        SendCommand("PRINT PAINTPREVIEW")
                        SendCommand("print boundary fit all")
                        SendCommand("PRINT MAXIMIZE")
                    End If


                    ' "Printed OK." records that the execute key-in was sent; no print result is
                    ' read back.
                    SendCommand("print execute ")
                    dr("Status") = "Printed OK."
                    Application.DoEvents()
                Next
            End If
            ' DataRow column lookup ignores case, so "date" writes the Date column.
            dr("date") = Now
        Next
        ' Spooling runs once, after all rows are processed, for the chosen printer.
        If (m_oForm1.chkUse_Spooler.Checked = True) Then
            clsPrint.Spooling(m_sPrinterName)
        End If

        Return True
    End Function
#End Region
#Region "Convert"
    Public Property sConvertedFileLocation() As String
        Get
            Return m_sConvertedFileLocation
        End Get
        Set(ByVal value As String)
            m_sConvertedFileLocation = value
        End Set
    End Property


    ''' <summary>
    ''' Uses the same connect, cancel and open sequence as StartBatchPrint, then exports the open
    ''' design in each selected format.
    ''' </summary>
    Public Function StartBatchConvert(ByRef dgv As DataGridView, ByRef TabFileSelection As TabControl) As Boolean
        Dim dr As DataRow
        Dim sNewFile As String

        'create columns
        If (dtFiles.Columns.Contains("Status") = False) Then dtFiles.Columns.Add("Status", GetType(String))
        'set status as pending for every file
        For Each drLooper As DataRow In dtFiles.Rows
            drLooper("Status") = "Pending."
        Next

        If (dtFiles.Columns.Contains("Date") = False) Then dtFiles.Columns.Add("Date", GetType(DateTime))

        Application.DoEvents()
        If (StartOrAttach(Base.clsUtil.Path_FixTrailingSeparator(Base.clsUtil.GetApplicationDirectoryPath(), "") & "empty.dgn") = False) Then
            If (StartOrAttach("") = False) Then
                MsgBox("Cannot connect to MicroStation!") : Return False
            End If
        End If

        'start the batch
        SetUserDGV1_BatchResults(dgv)
        For Each dr In dtFiles.Rows

            If (m_oForm1.btnExit.Text = "Exit") Then
                Exit For
            End If

            'open the file
            If (TabFileSelection.SelectedTab.Text <> "Active Document") Then 'when convering the file is already open
                If (System.IO.File.Exists(dr("Path and File Name").ToString()) = True) Then
                    dr("Status") = "Opening."

                    Application.DoEvents()

                    m_oMicroStation.Visible = False
                    m_oMicroStation.Visible = True
                    OpenDesignFile(dr("Path and File Name").ToString(), True)
                Else
                    dr("Status") = "File not found."
                End If
            End If

            If (CStr(dr("Status")) <> "File not found.") Then
                dr("Status") = "Settings."
                Application.DoEvents()

                If (bUseInitialFileLocationConvertion = True) Then
                    ' Both branches build an extensionless base path. With C:\dwg\plan.dgn this
                    ' branch gives C:\dwg\plan; with sConvertedFileLocation D:\out\ the other
                    ' branch gives D:\out\plan.
                    sNewFile = Base.clsUtil.Path_FixTrailingSeparator(System.IO.Path.GetDirectoryName(dr("Path and File Name").ToString()), "") & System.IO.Path.GetFileNameWithoutExtension(dr("Path and File Name").ToString())
                Else
                    sNewFile = sConvertedFileLocation & System.IO.Path.GetFileNameWithoutExtension(dr("Path and File Name").ToString())
                End If


                dr("Status") = "Converting."
                Application.DoEvents()
                ' The flags are independent, so several exports can run for one file. V7 and V8
                ' add a suffix to the base name (plan_v7, plan_v8), while DWG and DXF use the bare
                ' name.
                If (bSaveToDWG = True) Then
                    SendCommand("export dwg " & sNewFile)
                End If
                If (bSaveToDXF = True) Then
                    SendCommand("export dxf " & sNewFile)
                End If
                If (bSaveToV7 = True) Then
                    SendCommand("export v7 " & sNewFile & "_v7")
                End If
                If (bSaveToV8 = True) Then
                    SendCommand("export v8 " & sNewFile & "_v8")
                End If
                ' This is set even when no format flag was chosen.
                dr("Status") = "Converted OK."
                Application.DoEvents()
            End If
            dr("date") = Now
        Next

        Return True
    End Function
#End Region
#Region "Zip"
    Public Property bSaveToDWG() As Boolean
        Get
            Return m_bSaveToDWG
        End Get
        Set(ByVal value As Boolean)
            m_bSaveToDWG = value
        End Set
    End Property

    Public Property bSaveToDXF() As Boolean
        Get
            Return m_bSaveToDXF
        End Get
        Set(ByVal value As Boolean)
            m_bSaveToDXF = value
        End Set
    End Property

    Public Property bSaveToV7() As Boolean
        Get
            Return m_bSaveToV7
        End Get
        Set(ByVal value As Boolean)
            m_bSaveToV7 = value
        End Set
    End Property

    Public Property bSaveToV8() As Boolean
        Get
            Return m_bSaveToV8
        End Get
        Set(ByVal value As Boolean)
            m_bSaveToV8 = value
        End Set
    End Property

    Public Property bUseInitialFileLocationConvertion() As Boolean
        Get
            Return m_bUseInitialFileLocationConvertion
        End Get
        Set(ByVal value As Boolean)
            m_bUseInitialFileLocationConvertion = value
        End Set
    End Property

    ''' <summary>
    ''' In individual mode StartBatchZip overwrites this for every row, so afterward it holds the
    ''' last file's archive name.
    ''' </summary>
    Public Property sZipFileName() As String
        Get
            Return m_sZipFileName
        End Get
        Set(ByVal value As String)
            m_sZipFileName = value
        End Set
    End Property

    Public Property bZipFilesIndividually() As Boolean
        Get
            Return m_bZipFilesIndividually
        End Get
        Set(ByVal value As Boolean)
            m_bZipFilesIndividually = value
        End Set
    End Property

    Public Property sZipFileLocation() As String
        Get
            Return m_sZipFileLocation
        End Get
        Set(ByVal value As String)
            m_sZipFileLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Connects to MicroStation only on the Active Document tab; zipping itself works on file paths
    ''' alone.
    ''' </summary>
    Public Function StartBatchZip(ByRef dgv As DataGridView, ByRef TabFileSelection As TabControl) As Boolean
        Dim dr As DataRow
        Dim sFiles() As String
        Dim i As Integer
        Dim sError As String

        sError = ""

        m_cIonicZip = New clsIonicZip()

        ' A single slot that individual mode reuses for each row's path.
        ReDim sFiles(0)

        'create columns
        If (dtFiles.Columns.Contains("Status") = False) Then dtFiles.Columns.Add("Status", GetType(String))
        'set status as pending for every file
        For Each drLooper As DataRow In dtFiles.Rows
            drLooper("Status") = "Pending."
        Next

        If (dtFiles.Columns.Contains("Date") = False) Then dtFiles.Columns.Add("Date", GetType(DateTime))

        Application.DoEvents()
        If (TabFileSelection.SelectedTab.Text = "Active Document") Then
            If (StartOrAttach("") = False) Then
                MsgBox("Cannot connect to MicroStation!") : Return False
            End If
        End If


        SetUserDGV1_BatchResults(dgv)
        If (bZipFilesIndividually = True) Then
            For Each dr In dtFiles.Rows
                If (m_oForm1.btnExit.Text = "Exit") Then
                    Exit For
                End If

                dr("Status") = "Zipping..."
                Application.DoEvents()

                sFiles(0) = dr("Path and File Name").ToString()


                ' For C:\dwg\plan.dgn, ChangeExtension gives C:\dwg\plan.zip and GetFileName gives
                ' plan.zip, written under sZipFileLocation.
                sZipFileName = System.IO.Path.ChangeExtension(sFiles(0), "zip")
                sZipFileName = System.IO.Path.GetFileName(sZipFileName)
                sError = m_cIonicZip.DoZip(sFiles, sZipFileLocation & sZipFileName)

                ' DoZip returns an empty string on success; any other text becomes the row's
                ' Status.
                If (sError = "") Then
                    dr("Status") = "Zipped OK."
                Else
                    dr("Status") = sError
                End If

                Application.DoEvents()


                dr("date") = Now
            Next
        Else
            ' Each row fills the last slot, then the array grows by one. With three rows this
            ' leaves UBound 3 and an empty last slot, which the trim below removes.
            For i = 0 To dtFiles.Rows.Count - 1
                sFiles(UBound(sFiles, 1)) = dtFiles.Rows(i).Item("Path and File Name").ToString()
                ReDim Preserve sFiles(UBound(sFiles, 1) + 1)
                dtFiles.Rows(i).Item("Status") = "Zipping..."
            Next
            ' With zero rows this resizes to -1, giving an empty array.
            ReDim Preserve sFiles(UBound(sFiles, 1) - 1)

            ' Combined mode has no cancel check or per-row DoEvents; every row goes into one
            ' archive.
            sError = m_cIonicZip.DoZip(sFiles, sZipFileLocation & sZipFileName & ".zip")

            ' The single DoZip result is copied to every row, with the same timestamp step for
            ' each.
            If (sError = "") Then
                For i = 0 To dtFiles.Rows.Count - 1
                    dtFiles.Rows.Item(i).Item("Status") = "Zipped OK."
                    dtFiles.Rows.Item(i).Item("Date") = Now
                Next
            Else
                For i = 0 To dtFiles.Rows.Count - 1
                    dtFiles.Rows.Item(i).Item("Status") = sError
                    dtFiles.Rows.Item(i).Item("Date") = Now
                Next
            End If
        End If
        Return True
    End Function

#End Region
#Region "Automation"
    ''' <summary>
    ''' Returns the active design's full path, or an empty string when the connection fails or no
    ''' active document is set.
    ''' </summary>
    Public Function GetActiveDGN_FullName() As String
        If Not StartOrAttach("") Then
            MsgBox("Cannot connect to MicroStation!") : Return ""
        End If
        If (SetActiveDoc() = True) Then Return m_oDesignFile.FullName

        Return ""

    End Function
#End Region
    ''' <summary>
    ''' Auto-generates the columns from dtFiles and sizes them by position, so the table needs at
    ''' least three columns; the first fills the remaining width.
    ''' </summary>
    Private Sub SetUserDGV1_BatchResults(ByRef dgv As DataGridView)
        dgv.DataSource = dtFiles
        dgv.AllowUserToAddRows = False
        dgv.AutoGenerateColumns = True

        dgv.BackgroundColor = Color.White
        dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgv.Columns(1).Width = 80
        dgv.Columns(2).Width = 110
    End Sub

End Class
