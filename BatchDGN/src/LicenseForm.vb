Imports Base
''' <summary>
''' Dialog that shows this machine's user code and the remaining grace days, and checks a pasted
''' license key against the current hardware hash.
''' </summary>
Public Class LicenseForm

    Private Sub LicenseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The user code is the current hardware hash encrypted with EncryptionKey, so each
        ' computer yields its own code.
        UserCodeBox.Text = TrialLicense.SymmCrypto.Encrypt(TrialLicense.CurrentHardwareHash, TrialLicense.EncryptionKey)
        ' The day count is read once on load and is only refreshed after the e-mail button runs.
        Label2.Text = "There are " & TrialLicense.lZileramase.ToString & " day(s) left in your grace period."
        ToolTip1.SetToolTip(GroupBox2, "Several payment options available.")
        ToolTip1.SetToolTip(btnBuyNow, "Several payment options available.")

        ToolTip1.SetToolTip(GroupBox3, "'Create e-mail' button prepares the e-mail message with the user code to be sent to us." & vbCrLf & "Alternatively, copy and paste the user code and e-mail it to us at: sales@vendor.example" & vbCrLf & "You need to send us one user code for each computer where the application will run.")
        ToolTip1.SetToolTip(UserCodeBox, "To copy the code, highlight it, and press Ctrl + C or right-click the mouse button and click Copy.")
        ToolTip1.SetToolTip(btnE, "'Create e-mail' button prepares the e-mail message with the user code to be sent to us." & vbCrLf & "Alternatively, copy and paste the user code and e-mail it to us at: sales@vendor.example" & vbCrLf & "You need to send us one user code for each computer where the application will run.")
        ToolTip1.SetToolTip(GroupBox4, "Copy and paste the license key here.")

    End Sub

    Private Sub Image1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Image1.Click
        Process.Start("http://www.vendor.example")
    End Sub

    Private Sub btnBuyNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuyNow.Click
        Process.Start("http://www.vendor.example/MicroStation/BatchDGN/BatchDGN.html")
    End Sub

    Private Sub btnE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnE.Click

        ' The subject carries the assembly name and Major.Minor version, e.g. "… ~ Ver.2.1". The
        ' body is the user code, a new line, then values from TrialLicense.
        clsError.OpenEmail("sales@vendor.example", "License key request, " & My.Application.Info.AssemblyName & " ~ Ver." & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString, UserCodeBox.Text & Environment.NewLine & " click " & TrialLicense.CiteClickuri().ToString & ", " & TrialLicense.Cind())
        ' The trial state is updated after the mail is prepared, and the label below is rebuilt so
        ' it shows the recomputed day count.
        TrialLicense.UpdateTrialState()
        TrialLicense.preatirziu()
        Label2.Text = "There are " & TrialLicense.lZileramase.ToString & " day(s) left in your grace period."
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ValidateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateButton.Click
        Dim b As String
        ' With no stored hash, the typed key is decrypted with DecryptionKey. Otherwise the stored
        ' hash is decrypted with EncryptionKey and the typed text is not decrypted at all.
        If TrialLicense.StoredHardwareHash = "" Then
            b = TrialLicense.SymmCrypto.Decrypt(LicenseKeyBox.Text, TrialLicense.DecryptionKey)
        Else
            b = TrialLicense.SymmCrypto.Decrypt(TrialLicense.StoredHardwareHash, TrialLicense.EncryptionKey)
        End If

        ' Both sides use "And", so both comparisons are evaluated. An empty decryption result
        ' fails even if the current hash is also empty.
        If b.Length > 0 And b = TrialLicense.CurrentHardwareHash Then
            b = GetSetting(TrialLicense.SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, TrialLicense.EncryptionKey), "position", "01")
            ' The registry application name is the encrypted assembly name plus major version. A
            ' new major version therefore looks under a different key.
            SaveSetting(TrialLicense.SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, TrialLicense.EncryptionKey), "position", "01", LicenseKeyBox.Text)

            MsgBox("License key validated successfully! Thank you.")
            ' Hides the main form's reprocess button once the license is accepted.
            Form1.ReprocessButton.Visible = False
            Me.Close()
        Else
            MsgBox("Validation failed! Please contact sales@vendor.example for help.")
        End If
    End Sub

End Class
