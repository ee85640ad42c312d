Imports System.Reflection

''' <summary>
''' The Drag and Drop and Search Folder lists (UserDGV) of the main window.
''' </summary>
<TestFixture>
Public Class FileListTests

    <Test>
    Public Sub DroppedFiles_AreListedAndCounted()
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        Dim sFiles() As String = TestSetup.MakeFiles("drop", "a.dgn", "b.dgn")
        ' Files are added by a simulated drop and must be listed in drop order.
        DropFiles(oForm.UserDGV_DragDrop.DataGridView1, sFiles)
        ' The list draws its rows (under Mono a list whose paint throws is hidden behind a red cross).
        oForm.UserDGV_DragDrop.DataGridView1.DrawToBitmap(New Drawing.Bitmap(900, 300), New Drawing.Rectangle(0, 0, 900, 300))
        Assert.That(GridValues(oForm.UserDGV_DragDrop.DataGridView1), [Is].EqualTo(sFiles))
        ' The label counts every listed row and the selected ones; a drop selects none.
        Assert.That(oForm.UserDGV_DragDrop.Label1.Text, [Is].EqualTo("Total: 2, Selected: 0"))
    End Sub

    <Test>
    Public Sub DoubleClick_RemovesThatOneItem()
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        Dim oGrid As DataGridView = oForm.UserDGV_DragDrop.DataGridView1
        DropFiles(oGrid, "/x/a.dgn", "/x/b.dgn", "/x/c.dgn")
        ' Column 0, row 1 is the second file, b.dgn, so only it should go.
        TestSetup.Raise(oGrid, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 1))
        Assert.That(GridValues(oGrid), [Is].EqualTo({"/x/a.dgn", "/x/c.dgn"}))
    End Sub

    <Test>
    Public Sub ClearList_RemovesSelectedRows_OrAllWhenNoneIsSelected()
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        Dim oGrid As DataGridView = oForm.UserDGV_DragDrop.DataGridView1
        DropFiles(oGrid, "/x/a.dgn", "/x/b.dgn", "/x/c.dgn")
        ' Only the middle row is selected, so the first press removes only b.dgn.
        oGrid.Rows(1).Selected = True
        oForm.UserDGV_DragDrop.btnClearList.PerformClick()
        Assert.That(GridValues(oGrid), [Is].EqualTo({"/x/a.dgn", "/x/c.dgn"}))
        ' The second press removes everything that is left, and the label falls to zero.
        oForm.UserDGV_DragDrop.btnClearList.PerformClick()
        Assert.That(GridValues(oGrid), [Is].Empty)
        Assert.That(oForm.UserDGV_DragDrop.Label1.Text, [Is].EqualTo("Total: 0, Selected: 0"))
    End Sub

    <Test>
    Public Sub DraggedRow_MovesToTheRowItIsDroppedOn()
        Dim oForm As Batch_DGN.Form1 = FilesTab("Drag and Drop")
        Dim oGrid As DataGridView = oForm.UserDGV_DragDrop.DataGridView1
        DropFiles(oGrid, "/x/a.dgn", "/x/b.dgn", "/x/c.dgn")
        ' The cell rectangles are in grid coordinates; 5 pixels in from each corner lands inside
        ' the cell.
        Dim oSource As Drawing.Rectangle = oGrid.GetCellDisplayRectangle(0, 1, False)
        Dim oTarget As Drawing.Rectangle = oGrid.GetCellDisplayRectangle(0, 2, False)
        ' A left press on row 1 marks b.dgn as the row to drag.
        TestSetup.Raise(oGrid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, oSource.X + 5, oSource.Y + 5, 0))
        ' DragEventArgs takes screen coordinates, so the drop point is converted from grid to
        ' screen.
        Dim oDrop As Drawing.Point = oGrid.PointToScreen(New Drawing.Point(oTarget.X + 5, oTarget.Y + 5))
        ' As in Windows Forms, the drop has the effect the list chose while the row was over it.
        Dim oDrag As New DragEventArgs(New DataObject(oGrid.Rows(1)), 1, oDrop.X, oDrop.Y, DragDropEffects.Move, DragDropEffects.None)
        ' DragOver must run before DragDrop, because the drop uses the effect the list chose
        ' during the drag-over.
        TestSetup.Raise(oGrid, "OnDragOver", oDrag)
        TestSetup.Raise(oGrid, "OnDragDrop", oDrag)
        ' b.dgn moves to where c.dgn was, after it.
        Assert.That(GridValues(oGrid), [Is].EqualTo({"/x/a.dgn", "/x/c.dgn", "/x/b.dgn"}))
    End Sub

    <Test>
    Public Sub SelectFolder_ListsTheDesignFiles_OfSubfoldersOnlyWhenAsked()
        ' Only a.dgn and sub/c.dgn are expected at all; b.DGN with its upper-case extension and
        ' notes.txt appear in neither pass.
        Dim sFiles() As String = TestSetup.MakeFiles("search", "a.dgn", "b.DGN", "notes.txt", "sub/c.dgn")
        Dim oForm As Batch_DGN.Form1 = FilesTab("Search Folder")
        Dim oGrid As DataGridView = oForm.UserDGV_SearchFolders.DataGridView1
        For Each bSubfolders As Boolean In {False, True}
            ' The grid is emptied between passes, so each pass's result stands alone.
            oGrid.Rows.Clear()
            oForm.chkUseSubFolders.Checked = bSubfolders
            Using oDialogs As New DialogAnswerer
                ' The queued answer picks the files' folder in the folder dialog.
                oDialogs.Answer(ChooseFolder(oForm.FolderBrowserDialog1, Path.GetDirectoryName(sFiles(0))))
                oForm.btnSelectFolder_SearchFoldersTab.PerformClick()
            End Using
            ' Full paths are compared, since the listed paths may be written differently from
            ' those MakeFiles returns.
            Dim sFound() As String = GridValues(oGrid).Select(Function(sFile) Path.GetFullPath(sFile)).ToArray()
            If bSubfolders Then
                ' With subfolders, sub/c.dgn is found as well as a.dgn.
                Assert.That(sFound, [Is].EquivalentTo({sFiles(0), sFiles(3)}))
            Else
                Assert.That(sFound, [Is].EquivalentTo({sFiles(0)}))
            End If
            ' The grid is drawn so that a paint that throws fails the test.
            oGrid.DrawToBitmap(New Drawing.Bitmap(900, 300), New Drawing.Rectangle(0, 0, 900, 300))
        Next
        ' After the searches, Exit must read Exit again.
        Assert.That(oForm.btnExit.Text, [Is].EqualTo("Exit"))
    End Sub

    <Test>
    Public Sub SelectFolder_WithNoDesignFiles_SaysSo()
        Dim sFiles() As String = TestSetup.MakeFiles("nodgn", "notes.txt")
        Dim oForm As Batch_DGN.Form1 = FilesTab("Search Folder")
        Using oDialogs As New DialogAnswerer
            oDialogs.Answer(ChooseFolder(oForm.FolderBrowserDialog1, Path.GetDirectoryName(sFiles(0))))
            oForm.btnSelectFolder_SearchFoldersTab.PerformClick()
            ' The folder dialog's own text comes first, so the message is the last text recorded.
            Assert.That(oDialogs.Texts.Last(), [Is].EqualTo("No MicroStation documents found in the specified folder."))
        End Using
    End Sub

    <Test>
    Public Sub CancelDuringSearch_StopsIt()
        Dim sFiles() As String = TestSetup.MakeFiles("cancel", "a.dgn", "sub/b.dgn")
        Dim oForm As Batch_DGN.Form1 = FilesTab("Search Folder")
        ' Subfolders are searched, so the search is still running when the posted Exit click
        ' arrives.
        oForm.chkUseSubFolders.Checked = True
        Using oDialogs As New DialogAnswerer
            ' The first answer picks the folder, then posts an Exit click that is handled once the
            ' search lets messages through.
            oDialogs.Answer(Sub(oDialogForm)
                                ChooseFolder(oForm.FolderBrowserDialog1, Path.GetDirectoryName(sFiles(0)))(oDialogForm)
                                ' Pressed as soon as the search lets messages through.
                                oForm.BeginInvoke(New Action(Sub() oForm.btnExit.PerformClick()))
                            End Sub)
            ' The second answer OKs the message that the cancel brings up.
            oDialogs.Answer(Sub(oMessage) oMessage.DialogResult = DialogResult.OK)
            oForm.btnSelectFolder_SearchFoldersTab.PerformClick()
        End Using
        ' A cancelled search leaves nothing listed, and Exit reads Exit again.
        Assert.That(GridValues(oForm.UserDGV_SearchFolders.DataGridView1), [Is].Empty)
        Assert.That(oForm.btnExit.Text, [Is].EqualTo("Exit"))
    End Sub

    <Test>
    Public Sub SelectFiles_AddsTheChosenFiles()
        Dim sFiles() As String = TestSetup.MakeFiles("pick", "a.dgn", "b.dgn")
        Dim oForm As Batch_DGN.Form1 = FilesTab("Search Folder")
        ' The text box is set to the files' folder; the names typed into the dialog carry no
        ' folder.
        oForm.txtSelectFiles_SearchFoldersTab.Text = Path.GetDirectoryName(sFiles(0))
        Using oDialogs As New DialogAnswerer
            oDialogs.Answer(Sub(oDialogForm)
                                Dim oDialog As FileDialog = oForm.OpenFileDialog1
                                ' Mono's FileDialog keeps its name box and its Open button in
                                ' private fields, which are reached by reflection to type and
                                ' confirm the names.
                                Dim oFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                                ' Two quoted names separated by a space select both files at once.
                                CType(GetType(FileDialog).GetField("fileNameComboBox", oFlags).GetValue(oDialog), ComboBox).Text = """a.dgn"" ""b.dgn"""
                                CType(GetType(FileDialog).GetField("openSaveButton", oFlags).GetValue(oDialog), Button).PerformClick()
                            End Sub)
            oForm.btnSelectFiles_SearchFoldersTab.PerformClick()
        End Using
        Assert.That(GridValues(oForm.UserDGV_SearchFolders.DataGridView1).Select(Function(sFile) Path.GetFullPath(sFile)), [Is].EquivalentTo(sFiles))
    End Sub

End Class
