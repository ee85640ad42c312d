Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking the panel or its picture widens the panel to at least 465 pixels, and a panel that
    ''' is already wider keeps its width. Together with lblHide1, this expands and collapses the
    ''' panel, and panels 2 and 3 repeat the same pair of handlers.
    ''' </summary>
    Private Sub TableLayoutPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel1.Click, PictureBox1.Click
        If TableLayoutPanel1.Width < 465 Then
            TableLayoutPanel1.Width = 465
        End If
    End Sub

    Private Sub lblHide1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHide1.Click
        ' Collapses the panel to a 22-pixel strip. Clicking the panel again restores 465.
        TableLayoutPanel1.Width = 22
    End Sub

    Private Sub TableLayoutPanel2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel2.Click, PictureBox2.Click
        If TableLayoutPanel2.Width < 465 Then
            TableLayoutPanel2.Width = 465
        End If
    End Sub

    Private Sub lblHide2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHide2.Click
        TableLayoutPanel2.Width = 22
    End Sub

    Private Sub TableLayoutPanel3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel3.Click, PictureBox3.Click
        If TableLayoutPanel3.Width < 465 Then
            TableLayoutPanel3.Width = 465
        End If
    End Sub

    Private Sub lblHide3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHide3.Click
        TableLayoutPanel3.Width = 22
    End Sub

    Private Sub btnSelectZipFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectZipFileLocation.Click
        Dim strPath As String
        Dim varReturn As DialogResult

        strPath = txtZipFileLocation.Text

        FolderBrowserDialog1.ShowNewFolderButton = True

        'dSets folderbrowser's starting directory
        If Len(strPath) Then
            ' Len returns 0 for empty text, which counts as False, so the dialog starts in the
            ' current folder only when the box already holds one.
            FolderBrowserDialog1.SelectedPath = strPath
        End If

        'set box caption
        FolderBrowserDialog1.Description = "Select a Folder"

        'use .ShowDialog property to display form
        varReturn = FolderBrowserDialog1.ShowDialog()

        'handle return value.
        If varReturn = DialogResult.OK Then
            strPath = FolderBrowserDialog1.SelectedPath
            'Add a backslash to the path
            If Mid(strPath, Len(strPath), 1) <> "\" Then
                ' Adds a trailing backslash so a file name can be appended directly. For example,
                ' "D:\out" becomes "D:\out\", while "D:\" is left as it is.
                strPath = FolderBrowserDialog1.SelectedPath & "\"
            End If
            txtZipFileLocation.Text = strPath
        End If
    End Sub

    Public Sub Event_DoneWithFile(ByVal iFileCount As Integer, ByVal strFileName As String) Handles m_cIonicZip.DoneWithFile

    End Sub

    ''' <summary>
    ''' Fills the caller's DisplayRectangle with a top-to-bottom gradient from UpperColor to
    ''' LowerColor. Caller must be a Control, or DirectCast throws. It draws through CreateGraphics
    ''' rather than the paint event's Graphics.
    ''' </summary>
    Public Sub DrawGradient(ByVal UpperColor As Color, ByVal LowerColor As Color, _
     ByVal Caller As Object)

        'sets type of object passed to the proc
        Dim c As Control = DirectCast(Caller, Control)
        Dim oBrush As Drawing2D.LinearGradientBrush

        'Create Gradient Brush object 
        '(with it's size set to the callers drawing rectangle target)
        oBrush = New Drawing2D.LinearGradientBrush _
        (c.DisplayRectangle, UpperColor, LowerColor, _
         Drawing2D.LinearGradientMode.Vertical)

        'Add reference to graphic and paint on it.
        Dim gfx As Graphics = c.CreateGraphics()

        'convert to brush and fill
        gfx.FillRectangle(oBrush, c.DisplayRectangle)

        'cleanup
        oBrush.Dispose()
        ' Both objects are disposed on every call because the call repeats on each repaint.
        gfx.Dispose()

    End Sub

    Private Sub GradientsSample_Paint(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles Me.Paint

        ' sender here is the form, so the gradient covers the whole form background on each Paint.
        DrawGradient(Color.CornflowerBlue, Color.White, sender)
    End Sub
End Class
