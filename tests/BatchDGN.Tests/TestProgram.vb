''' <summary>
''' The program's main window as My.MyApplication makes it: the default instance of Form1, shown
''' with the licence dialog answered Cancel, or as the caller answers it.
''' </summary>
Public Module TestProgram

    Public Function MainForm(Optional ByVal oLicenceAnswer As Action(Of Form) = Nothing) As Batch_DGN.Form1
        Dim oForm As Batch_DGN.Form1 = Batch_DGN.My.MyProject.Forms.Form1
        If Not oForm.Visible Then
            Using oDialogs As New DialogAnswerer
                oDialogs.Answer(If(oLicenceAnswer, Sub(oLicence) DialogAnswerer.Click(oLicence, "btnCancel")))
                oForm.Show()
            End Using
            ' The splash screen, modal on its own thread, keeps the window disabled until it closes.
            DialogAnswerer.WaitFor(Function() Not Application.OpenForms.OfType(Of Batch_DGN.frmSplashScreen)().Any() AndAlso oForm.btnExit.CanSelect)
        End If
        Return oForm
    End Function

    ''' <summary>
    ''' Shows the Files Selection tab of that name, with an empty list.
    ''' </summary>
    Public Function FilesTab(ByVal sTab As String) As Batch_DGN.Form1
        Dim oForm As Batch_DGN.Form1 = MainForm()
        oForm.tabFilesSelection_BatchResults.SelectTab(0)
        oForm.TabFileSelection.SelectTab(oForm.TabFileSelection.TabPages.Cast(Of TabPage)().First(Function(oPage) oPage.Text = sTab))
        oForm.UserDGV_DragDrop.DataGridView1.Rows.Clear()
        oForm.UserDGV_SearchFolders.DataGridView1.Rows.Clear()
        Return oForm
    End Function

    ''' <summary>
    ''' Drops the files on a list as Windows Forms does, at the screen point given.
    ''' </summary>
    Public Sub DropFiles(ByVal oGrid As DataGridView, ByVal ParamArray sFiles() As String)
        Dim oData As New DataObject(DataFormats.FileDrop, sFiles)
        Dim oPoint As Drawing.Point = oGrid.PointToScreen(New Drawing.Point(1, 1))
        TestSetup.Raise(oGrid, "OnDragEnter", New DragEventArgs(oData, 0, oPoint.X, oPoint.Y, DragDropEffects.All, DragDropEffects.None))
        TestSetup.Raise(oGrid, "OnDragDrop", New DragEventArgs(oData, 0, oPoint.X, oPoint.Y, DragDropEffects.All, DragDropEffects.Copy))
    End Sub

    ''' <summary>
    ''' Presses a button and answers what it opens; returns the texts of the dialogs it showed.
    ''' </summary>
    Public Function Press(ByVal oButton As Button, ByVal ParamArray oAnswers() As Action(Of Form)) As List(Of String)
        Using oDialogs As New DialogAnswerer
            For Each oAnswer As Action(Of Form) In oAnswers
                oDialogs.Answer(oAnswer)
            Next
            oButton.PerformClick()
            Return oDialogs.Texts
        End Using
    End Function

    Public Function ZipEntries(ByVal sZipFile As String) As String()
        Using oZip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(sZipFile)
            Return oZip.Entries.Select(Function(oEntry) oEntry.FileName).ToArray()
        End Using
    End Function

    Public Function GridValues(ByVal oGrid As DataGridView, Optional ByVal iColumn As Integer = 0) As String()
        Return oGrid.Rows.Cast(Of DataGridViewRow)().Where(Function(oRow) Not oRow.IsNewRow).Select(Function(oRow) CStr(oRow.Cells(iColumn).Value)).ToArray()
    End Function

    ''' <summary>
    ''' Answers a folder dialog with OK on the folder given.
    ''' </summary>
    Public Function ChooseFolder(ByVal oDialog As FolderBrowserDialog, ByVal sFolder As String) As Action(Of Form)
        Return Sub(oDialogForm)
                   oDialog.SelectedPath = sFolder
                   oDialogForm.DialogResult = DialogResult.OK
               End Sub
    End Function

End Module
