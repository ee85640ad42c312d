''' <summary>
''' Shows the product's name and version at start and closes itself when Timer1 first ticks.
''' </summary>
Public Class frmSplashScreen

    Private Sub frmSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicationTitle.Text = My.Application.Info.AssemblyName
        Version.Text = "Ver." & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        ' Ends ShowDialog; Close is not honoured while the licence dialog is modal on the main thread.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
