Imports Base.clsExcel
Partial Public Class FormFoundExelFiles
    Private m_cExcel As New Base.clsExcel
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim i As Integer
        Dim theWorkbooks() As Object


        ' Only a return value of 1 counts as connected. Any other value shows the message and
        ' leaves the list empty.
        If m_cExcel.ConnectToExcel(True, True, True, True) <> 1 Then
            MsgBox("Excel is not running! Open an Excel file and try again.")
            Exit Sub
        End If

        theWorkbooks = m_cExcel.GetAllWorkbooks

        For i = LBound(theWorkbooks) To UBound(theWorkbooks)
            ' UCase makes the check case-insensitive, so the personal macro workbook is never
            ' listed.
            If UCase(theWorkbooks(i).Name) <> "PERSONAL.XLS" Then
                ListBox1.Items.Add(theWorkbooks(i).Path & "\" & theWorkbooks(i).Name)
            End If
        Next i
    End Sub
    Private Sub FormFoundExelFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub
    Private Sub ListBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedValueChanged
        ' A workbook with an empty Path is listed as "\name", so the leading backslash is
        ' stripped. The chosen path is left in Tag when the form closes.
        If Mid(ListBox1.Text, 1, 1) = "\" Then
            Me.Tag = Mid(ListBox1.Text, 2)
        Else : Me.Tag = ListBox1.Text
        End If

        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
