''' <summary>
''' Shows the product's name and version at start and closes itself when Timer1 first ticks.
''' They stand in its title bar, drawn by the window manager: the splash runs on a thread of its
''' own, and text drawn by Mono's libgdiplus on two threads at once corrupts its memory.
''' </summary>
Public Class frmSplashScreen

    Private Sub frmSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.AssemblyName & " ~ Ver." & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        ' Ends ShowDialog; Close is not honoured while the licence dialog is modal on the main thread.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
