''' <summary>
''' Keeps trial and license state in per-user VB registry settings whose application name is the
''' encrypted assembly name plus major version, all under section "position". Key 01 holds an
''' encrypted value that the license check compares against a stored or freshly computed one. Key 02
''' holds the trial start date, key 03 a once-only extension flag, and key L a counter. preatirziu
''' writes the days left into the shared lZileramase, which UpdateTrialState reads, so preatirziu
''' must run first for that value to be current.
''' </summary>
Module TrialLicense

    Public DecryptionKey As String = "<decryption-key>"
    Public EncryptionKey As String = "<encryption-key>"
    Public lZileramase As Long
    ''' <summary>
    ''' When non-empty, this is decrypted and used instead of Hwi.Value as the value the license
    ''' setting must match.
    ''' </summary>
    Public StoredHardwareHash As String = ""
    Public CurrentHardwareHash As String = ""
    Public SymmCrypto As New SymmCrypto(SymmCrypto.SymmProvEnum.Des)

    Public Function IsLicenseValid() As Boolean
        Dim scr As String
        Dim Hwi As fp

        ' A missing key returns an empty string, which the check below always rejects.
        scr = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "01", "")
        scr = SymmCrypto.Decrypt(scr, DecryptionKey)

        Hwi = New fp
        Hwi.UseCpuID = False
        Hwi.UseBiosID = True
        Hwi.UseDiskID = True
        Hwi.UseBaseID = False
        Hwi.UseVideoID = False
        Hwi.UseMacID = False
        Hwi.ReturnLength = 16

        If StoredHardwareHash <> "" Then
            CurrentHardwareHash = SymmCrypto.Decrypt(StoredHardwareHash, EncryptionKey)
        Else : CurrentHardwareHash = Hwi.Value
        End If


        ' Both conditions are needed, because an empty setting would otherwise match an empty
        ' comparison value.
        If scr = CurrentHardwareHash And scr <> "" Then
            IsLicenseValid = True
        Else : IsLicenseValid = False
        End If
    End Function

    Public Function preatirziu() As Long
        Dim Inceputtrial, Acum As Date
        Dim citireinceput As String
        Dim eroare As Exception

        citireinceput = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", "")

        If citireinceput = "" Then
            Inceputtrial = Now.Date
            SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", Inceputtrial.ToString("yyyy-MM-dd"))
        Else
            Try
                ' Only the first 10 characters are parsed, so anything after yyyy-MM-dd is
                ' ignored; a malformed date is reported and End then stops the whole process.
                Inceputtrial = Date.ParseExact(Mid(citireinceput, 1, 10), "yyyy-MM-dd", Nothing)
            Catch eroare
                Base.clsError.FormatErrorText(eroare, "")
                End
            End Try
        End If
        Acum = Now.Date
        ' For example, a start 12 days ago gives 30 - 12 = 18 days left, while a start 35 days ago
        ' gives -5, which is clamped to 0.
        lZileramase = 30 - DateDiff(DateInterval.Day, Inceputtrial, Acum)
        If lZileramase < 0 Then lZileramase = 0

        Return lZileramase

    End Function

    Public Function CiteClickuri() As Integer
        Dim retVal As Integer
        ' The stored text is converted implicitly to Integer, and "0" is used when the key is
        ' unset.
        retVal = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "L", "0")
        Return retVal
    End Function

    Public Function Cind() As String
        Dim c, x As String
        c = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", "")
        ' Mid on an empty setting returns an empty string, so an unset start date yields "".
        x = Mid(c, 1, 10)
        Return x
    End Function
    Public Sub InregClickuri()
        Dim clk As Integer
        ' The count is stored as text, and each call adds one to it.
        clk = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "L", "0")
        clk = clk + 1
        SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "L", clk.ToString)
    End Sub

    Public Sub UpdateTrialState()
        Dim v As String
        Dim dins As DateTime
        v = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "03", "")
        ' Key 03 makes the extension branches run at most once; while it is unset and 10 or more
        ' days remain, nothing is written, so a later call can still extend.
        If v = "" Then

            Dim citireinceput As String

            citireinceput = GetSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", "")
            If citireinceput = "" Then
                dins = Date.Today
                SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", dins.ToString("yyyy-MM-dd"))
            ElseIf lZileramase <= 0 Then
                ' Moving the start back 20 days gives 30 - 20 = 10 days left on the next
                ' preatirziu call.
                dins = Date.Today.AddDays(-20)
                SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "03", "1")
                SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", dins.ToString("yyyy-MM-dd"))
            ElseIf lZileramase < 10 Then
                ' Pushing the start 10 days later adds 10 days, so 7 days left becomes 17.
                dins = CDate(citireinceput).AddDays(10)
                SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "03", "1")
                SaveSetting(SymmCrypto.Encrypt(My.Application.Info.AssemblyName & My.Application.Info.Version.Major.ToString, EncryptionKey), "position", "02", dins.ToString("yyyy-MM-dd"))
            End If
        End If
    End Sub


End Module
