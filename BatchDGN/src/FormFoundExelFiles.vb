Imports Base.clsExcel
Partial Public Class FormFoundExelFiles
    Private m_cExcel As New Base.clsExcel
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim i As Integer
        Dim theSheets() As Object
        Dim vTest As Object = Nothing


        If m_cExcel.ConnectToExcel(True, True, True, True) <> 1 Then
            MsgBox("Excel is not running! Open an Excel file and try again.")
            Exit Sub
        End If

        theSheets = m_cExcel.GetAllWorkbooks

        For i = LBound(theSheets) To UBound(theSheets)
            vTest = UCase(theSheets(i).Name)

            If vTest <> "PERSONAL.XLS" Then
                ListBox1.Items.Add(theSheets(i).Path & "\" & theSheets(i).Name)
            End If
        Next i
    End Sub
    Private Sub FormFoundExelFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub
    Private Sub ListBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedValueChanged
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
