<TestFixture>
Public Class StartTests

    <Test>
    Public Sub Start_ShowsLicenceDialog_ThenMainWindowIsReady()
        Using oDialogs As New DialogAnswerer
            oDialogs.Answer(Sub(oLicence) DialogAnswerer.Click(oLicence, "btnCancel"))
            Dim oForm As Batch_DGN.Form1 = Batch_DGN.My.MyProject.Forms.Form1
            oForm.Show()
            TestContext.Progress.WriteLine("DIALOGS: " & String.Join("|", oDialogs.Texts) & " TITLE " & oForm.Text & " SIZE " & oForm.Size.ToString)
            Assert.That(oForm.ToolStripStatusLabel1.Text, [Is].EqualTo("Ready"))
            Assert.That(oForm.lstPlotDevices.Items, Has.Member("Plotter"))
        End Using
    End Sub

End Class
